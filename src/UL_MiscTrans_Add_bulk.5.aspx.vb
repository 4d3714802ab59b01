Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI

Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDeveloper


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page

#Region " Variable Declaration "

    ''String manipulation class

    ''Declaring Variables to check whether Scr. has child screens or not.

#End Region

#Region " Tool Bar Actions "
    ''' <summary>
    ''' Runs the Get Draft (G), History (H) or Get Unauthorised (U) toolbar action, choosing the
    ''' branch from the trimmed ToolTxt value. Any other value does nothing. Each branch writes an
    ''' audit row unless blnFrmShowMsg is True. It then either sends a view-mode page to the add
    ''' page or runs the matching action procedure on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal [Action] As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try

            ' HdnPageQryStrVal holds "menu id|screen id|menu path|access rights". Positions 1 to 4
            ' pick those fields, and a missing field comes back as "".
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrEvScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAccRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            If ToolTxt.Value.Trim = "G" Then
                If blnFrmShowMsg = False Then
                    'If the Action process is G then the Audit entry is inserted.
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode ("V") the action needs the add page, so the chosen mode is stored
                ' in the session under the screen id plus "CALLED" and the request is redirected.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'the existing page is navigated to add page for maintaining draft.
                    Session.Add(StrEvScrId & "CALLED", "G")
                    ' The operation tag is changed before AsgnEntColintoStorage, so the stored
                    ' entity collection carries the new mode into the add page.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' A child screen adds CHILD=YES to the query string. Redirect is called with
                    ' False, so the request is not ended and the rest of this method still runs.
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag is set first so ProcGetDraftAction runs in mode G.
                    ' Storage and session are written afterwards so they hold the procedure's
                    ' results.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                ' The History branch follows the same steps as the Get Draft branch, with "H" as
                ' the mode and audit label.
                If blnFrmShowMsg = False Then
                    'If the Action process is H then the Audit entry is inserted.
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'the existing page is navigated to add page for maintaining history.
                    Session.Add(StrEvScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Sets mode H before ProcGetHistoryAction runs, then saves the results.
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                ' The Get Unauthorised branch follows the same steps again, with "U".
                If blnFrmShowMsg = False Then
                    'If the Action process is U then the Audit entry is inserted.
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'the existing page is navigated to add page for maintaining unauthorised.
                    Session.Add(StrEvScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrEvScrId & "&MPT=" & StrPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Sets mode U before ProcGetUnauthorised runs, then saves the results.
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' Rethrows the caught exception unchanged, so callers see the original stack trace.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This Function navigates to the Get It Screen
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FnGetIt() As Object
        ' The txtGetIt field must be in the posted form, or ToUpper is called on Nothing and
        ' throws. Upper-casing makes the lookup ignore letter case.
        Try
            Dim StrGetItTxt As String = Request.Form("txtGetIt").ToUpper
            Dim coll As New Collection
            Dim TmPPgQS As String
            ' FnGetItCommon resolves the typed text against the current screen id and the user's
            ' id and job role. It returns a Collection describing the target screen.
            coll = objUIFunctions.FnGetItCommon(StrGetItTxt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

            ' Nothing means the text matched no screen. Focus goes back to the text box and no
            ' navigation happens.
            If IsNothing(coll) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"

            '-1 value denotes there are values else All collection variables are false
            If coll("HasValues") = -1 Then
                ' The current hidden value is saved and put back at the end. The target's menu,
                ' screen, path and rights are only needed while the redirect or script is
                ' prepared, and this page keeps its own context.
                TmPPgQS = HdnPageQryStrVal.Value
                ' Rebuilds the hidden value in the same four-field order that FnRetPageHdnVal
                ' reads.
                HdnPageQryStrVal.Value = coll.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += coll.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += coll.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += coll.Item("AccessRights")
                ' Under the target screen id plus "CALLED", stores the acronym, type, mode and key
                ' fields joined by StrSeperator. The G/H/U actions store only a single letter
                ' under the same kind of key.
                Session.Item(coll.Item("ScreenId") & "CALLED") = coll.Item("ScrAcronym") + StrSeperator
                Session.Item(coll.Item("ScreenId") & "CALLED") += coll.Item("ScrType") + StrSeperator
                Session.Item(coll.Item("ScreenId") & "CALLED") += coll.Item("Mode") + StrSeperator
                Session.Item(coll.Item("ScreenId") & "CALLED") += coll.Item("KeyFields")
                Session.Item(coll.Item("ScreenId") & "PrntTlBarAXN") = coll.Item("Mode")

                ' When SplitLength is above 1, "EV" and "N" screens open in a new window through a
                ' startup script, and "EV" also sets evScrType in the session. Other types, and
                ' any SplitLength of 1 or less, redirect to PageType.
                If coll.Item("SplitLength") > 1 Then
                    Select Case UCase(coll.Item("ScrType"))
                        Case "EV"
                            Session.Item("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", coll.Item("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", coll.Item("PageType"))
                        Case Else
                            Response.Redirect(coll.Item("PageType"), False)
                    End Select
                Else
                    Response.Redirect(coll.Item("PageType"), False)
                End If
                ' Because the redirects pass False, execution reaches this restore line in every
                ' branch.
                HdnPageQryStrVal.Value = TmPPgQS
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Subroutines/Functions used for manipulating collection"

    ''' <summary>
    ''' Each element of ColnEntVar is a Collection keyed "NAME" and "INNERTEXT". Every element whose
    ''' NAME matches is updated, not just the first. ColnEntVar must already be filled, since UBound
    ''' throws on Nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) As Object
        Dim cnt As Integer
        Try
            For cnt = 0 To UBound(ColnEntVar)
                If ColnEntVar(cnt).Item("NAME") = ItemName Then
                    Dim tempStr As Object
                    tempStr = ColnEntVar(cnt).Item("INNERTEXT")
                    ' A Collection item cannot be replaced by key, so the old value is removed and
                    ' a new one is added under the same key.
                    ColnEntVar(cnt).Remove("INNERTEXT")
                    If Append Then
                        ' With Append, the old and new values are joined with +. For example, "AB"
                        ' and "C" give "ABC".
                        ColnEntVar(cnt).Add(tempStr + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(cnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first element whose NAME matches. It returns "" when ColnEntVar
    ''' is Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String

        Dim cnt, tempCnt As Integer
        Dim tempStr As String = ""
        Try
            If Not IsNothing(ColnEntVar) Then
                tempCnt = UBound(ColnEntVar)
                For cnt = 0 To tempCnt

                    If ColnEntVar(cnt).Item("NAME") = ItemName Then
                        tempStr = CStr(ColnEntVar(cnt).Item("INNERTEXT"))
                        Exit For
                    End If
                Next
            End If
            Return tempStr
        Catch ex As Exception
            Throw
        End Try

    End Function

#End Region

#Region "Message Box Operations"
    ''' <summary>
    ''' True when the root ERRMSG element has at least one child named MsgType. Otherwise the
    ''' function falls through to the default value False. XML names are case-sensitive, so callers
    ''' pass upper-case names. A root other than ERRMSG leaves XmlMain as Nothing and throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim n As Integer
        Try
            Dim XmlDoc As New XmlDocument
            ' With no resolver, external resources referenced by the message XML are not fetched.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrXML)
            Dim XmlMain As XmlNode
            XmlMain = XmlDoc.SelectSingleNode("ERRMSG")
            n = XmlMain.SelectNodes(MsgType).Count
            If n > 0 Then Return True
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the button type, default focus and default event out of ERRMSG/MSGBOXSET into the
    ''' three ByRef arguments. All three child elements must exist.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Try
            Dim xmnl As XmlElement
            xmnl = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = xmnl.Item("BTNTYPE").InnerText
            StrDefFocus = xmnl.Item("DEFFOCUS").InnerText
            StrDefEvent = xmnl.Item("DEFEVENT").InnerText
            xmnl = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds the client script that shows StrRtnErrMsg through FnDispMsg. Button settings come
    ''' from MSGBOXSET when the message has one, otherwise from the Action code. After the box,
    ''' follow-up toolbar script may be added.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False) As Object
        Dim strscript As String
        Dim StrBtnType As String
        Dim StrDefFocus As String
        Dim StrDefEvent As String
        Dim StrStartMsg As String
        Try
            Dim XmlDoc As New XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrRtnErrMsg)
            Dim xnode As XmlNode
            xnode = XmlDoc.SelectSingleNode("ERRMSG")
            If xnode.SelectNodes("MSGBOXSET").Count > 0 Then

                FnMsgBoxSettings(XmlDoc, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action
                    ' Navigation and view-style actions get a plain OK box.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" '-- Determine the message type
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E" '-- Determine the message type
                        ' For C, A and E, BREXCEPTIONS entries add resource text P038 to MSGVALUE
                        ' and ask yes/no, with "yes" as the default event and focus on "no".
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                    Case "CN"
                        ' For CN on a screen with child pages, resource text P039 is passed as the
                        ' start message with a yes/no box. Actions not listed leave the settings
                        ' as Nothing.
                        If blnHasChildPage = True Then
                            StrStartMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' An E action with an empty MSGVALUE shows no box and reloads through FnRetriveFromDs
            ' instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' JavaScriptStringEncode escapes quotes and line breaks, so the XML message fits
                ' inside the single-quoted script arguments.
                strscript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & HttpUtility.JavaScriptStringEncode(StrStartMsg) & "');"
                ' After a toolbar action, PROCESS entries trigger FnAfterTBaction. The screen type
                ' comes from ViewState when set, otherwise "Y" with child pages and "N" without.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    Dim StrScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If

                    HdnScrType.Value = Trim(StrScrType)
                    strscript = strscript & "FnAfterTBaction('" & Trim(StrScrType) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    ' VALIDATIONS entries restore the toolbar action that came before this one,
                    ' then rebuild the toolbar for the screen type.
                    ToolTxt.Value = ViewState("PreTBAction")
                    Dim StrScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    strscript = strscript & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                End If

                strscript += "</SCRIPT>"
                ' The script is registered under the key "ErrorMsg". The message is kept in
                ' ViewState so it is available on the next postback.
                RegisterStartupScript("ErrorMsg", strscript)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Constants Declaration "
    ''' <summary>
    ''' Sets the first TagName element to the current MSGVALUE text followed by value, and returns
    ''' the whole document. Called with "MSGVALUE", this appends: "Saved" plus " OK" gives "Saved
    ''' OK". Value is assigned as InnerXml, so any markup in it is parsed. A missing element throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xmlDoc As New XmlDocument
            Dim xmlElm As XmlElement
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(XMLStr)
            xmlElm = xmlDoc.GetElementsByTagName(TagName).Item(0)
            xmlElm.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim objXmlDoc As New XmlDocument
            Dim TagValues As XmlNodeList
            objXmlDoc.XmlResolver = Nothing
            objXmlDoc.LoadXml(Str)
            TagValues = objXmlDoc.GetElementsByTagName(TagName)
            ' Matches the tag anywhere in the document and returns the inner XML of the first
            ' match, or "" when there is none.
            If TagValues.Count > 0 Then Return TagValues(0).InnerXml Else Return ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Position is 1-based. For "M1|S2|P|R", 2 gives "S2" and 5 gives "", because the four parts
    ''' fail the length check. An empty Value splits into one empty part, so position 1 returns "".
    ''' Position 0 indexes -1 and throws.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            ' Split replaces this preallocated array, so its size has no effect.
            Dim strvalue As String() = New String(4) {}
            strvalue = Split(Value, "|")
            If strvalue.Length >= ForMenuOrScreenOrPathOrRights Then Return strvalue(ForMenuOrScreenOrPathOrRights - 1) Else Return ""
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' Passes the session's UNQID along with the screen id and key fields to the shared
            ' lookup and returns its result as is.
            Return objUIFunctions.FnGetUnAuthorizedId(Session.Item("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
