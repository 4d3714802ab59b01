Imports WELNONOFRW

Imports System.Xml

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page


#Region "FUNCTION: FnGHUToolBarAction"
    ''' <summary>
    ''' Code-behind helpers for a page that runs toolbar actions, quick screen jumps and message
    ''' boxes from hidden fields, session values and ColnEntVar, an array of name/value collections.
    ''' HdnPageQryStrVal carries menu id, screen id, menu path and access rights joined by "|", and
    ''' FnRetPageHdnVal splits it by 1-based position. FnGHUToolBarAction and FnGetIt use those
    ''' parts to build redirect URLs and session keys made of a screen id plus "CALLED".
    ''' FnRtnColValue and FnChangeColValues read and rewrite the evOprtnTag entry, which decides
    ''' whether a G, H or U request reloads the add page or runs in place. FnShowMsgPage parses the
    ''' ERRMSG XML in StrRtnErrMsg with the XML helpers below, picks button settings and registers a
    ''' script that shows the message and resets the toolbar.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' Positions 1 to 4 of HdnPageQryStrVal give the next menu, screen, path and rights; a
            ' missing position yields "" and the URL still builds.
            Dim StrNxtMnuId, StrNxtScrId, StrNxtMnuPath, StrNxtAcr As String
            StrNxtMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrNxtScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrNxtMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrNxtAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' ToolTxt holds the toolbar letter: G gets a draft, H shows history and U gets
            ' unauthorised records; any other letter does nothing here.
            If ToolTxt.Value.Trim = "G" Then
                ' Passing blnFrmShowMsg = True suppresses only the audit insert; the action itself
                ' still runs.
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")

                ' In view mode ("V") the action is not run here; the letter is left in session
                ' under the screen id plus "CALLED", the new tag and fields are stored, and the
                ' add page is requested again.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrNxtScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    ' Storage runs after FnChangeColValues, so the saved column set already
                    ' carries the new tag across the redirect.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        ' Redirect with False does not abort the thread, so execution returns here
                        ' and the Try block completes normally.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag is set before the action runs and the result is
                    ' stored afterwards, the same order used for H and U below.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrNxtScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrNxtScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrNxtAcr & "&MID=" & StrNxtMnuId & "&SCR=" & StrNxtScrId & "&MPT=" & StrNxtMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' The bare Throw rethrows the original exception, leaving handling to the caller, as
            ' in each function below.
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnGetIt"
    Private Function FnGetIt()
        Try
            ' The typed code is upper-cased before lookup, so the case the user typed does not
            ' matter.
            Dim StrInput As String = Request.Form("txtGetIt").ToUpper
            Dim ArrColln As New Collection

            ' FnGetItCommon resolves the code for the current screen id, user and job role.
            ArrColln = objUIFunctions.FnGetItCommon(StrInput, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' Nothing means no target was resolved; focus returns to the box and nothing else
            ' changes.
            If IsNothing(ArrColln) Then
                SetFocus("txtGetIt")
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the numeric value of True in VB, so this branch runs when the lookup
                ' reports a target.
                If ArrColln.Item("HasValues") = -1 Then
                    ' HdnPageQryStrVal is swapped for the target's menu|screen|path|rights and
                    ' restored at the end, so this page keeps its own values once the redirect or
                    ' script is set up.
                    Dim StrSavePageQryStrVal As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ArrColln.Item("MnuId") + "|"
                    HdnPageQryStrVal.Value += ArrColln.Item("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ArrColln.Item("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ArrColln.Item("AccessRights")
                    ' The target's CALLED entry packs acronym, screen type, mode and key fields
                    ' separated by StrSeperator; the mode alone also goes under PrntTlBarAXN.
                    Session.Item(ArrColln.Item("ScreenId") & "CALLED") = ArrColln.Item("ScrAcronym") + StrSeperator
                    Session.Item(ArrColln.Item("ScreenId") & "CALLED") += ArrColln.Item("ScrType") + StrSeperator
                    Session.Item(ArrColln.Item("ScreenId") & "CALLED") += ArrColln.Item("Mode") + StrSeperator
                    Session.Item(ArrColln.Item("ScreenId") & "CALLED") += ArrColln.Item("KeyFields")
                    Session.Item(ArrColln.Item("ScreenId") & "PrntTlBarAXN") = ArrColln.Item("Mode")

                    ' With SplitLength above 1, types EV and N register PageType as the
                    ' OpenNewWindow startup script, EV also setting evScrType; any other type, or
                    ' SplitLength of 1 or less, redirects to PageType.
                    If ArrColln.Item("SplitLength") > 1 Then
                        Select Case UCase(ArrColln.Item("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                Me.RegisterStartupScript("OpenNewWindow", ArrColln.Item("PageType"))
                            Case "N"
                                Me.RegisterStartupScript("OpenNewWindow", ArrColln.Item("PageType"))
                            Case Else
                                Response.Redirect(ArrColln.Item("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ArrColln.Item("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrSavePageQryStrVal
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnChangeColValues"
    ''' <summary>
    ''' Sets INNERTEXT on every entry whose NAME equals ItemName, not just the first; with Append
    ''' the old text is kept in front, so "AB" plus "C" gives "ABC". A Collection item cannot be
    ''' replaced in place, so it is removed and re-added under the same key. There is no Nothing
    ''' check here, so ColnEntVar must already be filled; a name with no match changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i, intUArr As Integer
            Dim _objValue As Object
            intUArr = UBound(ColnEntVar)
            For i = 0 To intUArr
                If ColnEntVar(i)("NAME") = ItemName Then
                    _objValue = ColnEntVar(i)("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then ColnEntVar(i).Add(_objValue + ItemValue, "INNERTEXT") Else ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnRtnColValue"
    ''' <summary>
    ''' Returns INNERTEXT of the first entry whose NAME matches, or "" when ColnEntVar is Nothing or
    ''' nothing matches, so callers can compare the result directly with "V".
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim i, intUArr As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                intUArr = UBound(ColnEntVar)
                For i = 0 To intUArr
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnIsMsgTypeExist"
    ''' <summary>
    ''' True when the ERRMSG root has at least one child element named MsgType; otherwise it falls
    ''' through to the Boolean default False. XML names are case-sensitive, which is why callers
    ''' pass upper-cased names. Without an ERRMSG root XEl is Nothing and the exception is rethrown.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New XmlDocument
            Dim XEl As XmlNode
            Dim IntCount As Integer
            XDoc.LoadXml(StrXML)
            XEl = XDoc.SelectSingleNode("ERRMSG")
            IntCount = XEl.SelectNodes(MsgType).Count
            If IntCount > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnMsgBoxSettings"
    ''' <summary>
    ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments;
    ''' FnShowMsgPage calls it only after finding MSGBOXSET, and all three children must be present.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XEl As XmlElement
            XEl = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XEl("BTNTYPE").InnerText
            StrDefFocus = XEl("DEFFOCUS").InnerText
            StrDefEvent = XEl("DEFEVENT").InnerText
            XEl = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "FUNCTION: FnShowMsgPage"
    ''' <summary>
    ''' Settings sent in the XML take priority; otherwise Action picks them. Load and navigation
    ''' codes get one ok button, add codes C, A and E ask yes/no when BREXCEPTIONS is present, and
    ''' CN asks yes/no only for a page with child pages. Any other Action leaves the settings unset,
    ''' so they enter the script as empty text.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XDoc As New XmlDocument
            Dim XEl As XmlNode
            Dim StrDefFocus, StrDefEvent, StrBtnType, StrTBAction, OsStrMsg As String
            XDoc.LoadXml(StrRtnErrMsg)
            XEl = XDoc.SelectSingleNode("ERRMSG")

            If XEl.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" ' All of Load  and Navigational Actions are Exceptionally Handled
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E" 'All Add Actions
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            ' The P038 text in the current language is appended to the existing
                            ' MSGVALUE; focus defaults to yes while the default event is no.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    Case "CN"
                        If blnHasChildPage = True Then
                            ' For CN the P039 text is not merged into the XML; it travels as the
                            ' last FnDispMsg argument.
                            OsStrMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                End Select
            End If
            ' An E action with an empty MSGVALUE registers no message and calls FnRetriveFromDs
            ' instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Both message strings go through JavaScriptStringEncode, so quotes and line
                ' breaks cannot end the single-quoted script literals; the other arguments are
                ' inserted as they are.
                Dim StrErrMsg As String = "<SCRIPT language='javascript'>" & _
                         "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(OsStrMsg) & "');"
                ' And evaluates both sides, so the XML is parsed for PROCESS even when
                ' AfterTbAction is False. The toolbar state is ViewState ScrType when set, else Y
                ' for a page with child pages and N otherwise.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrTBAction = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrTBAction = "Y"
                        Else
                            StrTBAction = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrTBAction)
                    StrErrMsg &= "FnAfterTBaction('" & Trim(StrTBAction) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' On validation messages the toolbar letter reverts to ViewState PreTBAction
                    ' and the toolbar is rebuilt for the same Y/N state.
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrTBAction = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrTBAction = "Y"
                        Else
                            StrTBAction = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrTBAction)
                    StrErrMsg &= "objTB.Build('" & Trim(StrTBAction) & "');objTB.fnChangeTBBtn('" & Trim(StrTBAction) & "');"
                End If

                StrErrMsg += "</SCRIPT>"
                Me.RegisterStartupScript("ErrorMsg", StrErrMsg)
                ' The message is kept in ViewState so it is still available on the next postback.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "FUNCTION: FnSetTagValue"
    ''' <summary>
    ''' Replaces the content of the first TagName element with the current MSGVALUE content followed
    ''' by value, and returns the document as text; with TagName MSGVALUE, "Save failed." plus "
    ''' Continue?" becomes "Save failed. Continue?". value is set as InnerXml, so markup in it
    ''' becomes elements, and XMLStr must contain a TagName element.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument
            Dim AL_XEL As XmlElement
            XDoc.LoadXml(XMLStr)
            AL_XEL = XDoc.GetElementsByTagName(TagName).Item(0)
            AL_XEL.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FUNCTION: FnGetTagValue"
    ''' <summary>
    ''' Returns the inner XML of the first TagName element, or "" when none exists; InnerXml keeps
    ''' child markup and escapes, so "a &amp;amp; b" stays escaped.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            Dim AL_XNL As XmlNodeList
            XDoc.LoadXml(Str)
            AL_XNL = XDoc.GetElementsByTagName(TagName)
            If AL_XNL.Count > 0 Then
                FnGetTagValue = AL_XNL.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function : FnRetPageHdnVal"
    ''' <summary>
    ''' Returns the part at the 1-based position: "M1|S2|P3|R4" with 2 gives "S2", while "M1|S2"
    ''' with 3 gives "" because only two parts exist. The array returned by Split replaces the
    ''' five-slot one declared here.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArray(4) As String
            StrArray = Split(Value, "|")
            If StrArray.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrArray(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function : FnGetUnAuthorizedId"
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' Passes the session UNQID with the screen id and key fields and returns the result
            ' unchanged.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
