Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Web.UI
Imports System.Web.UI.Page
Namespace WELNONO
Partial Class UL_MiscTrans_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Language code passed to objTdll.FNReadResource when FnShowMsgPage loads the P038 and P039
    ''' message texts.
    ''' </summary>
    Dim strlang As String
    ''' <summary>
    ''' XML message string with an ERRMSG root; FnShowMsgPage parses it, may append text to its
    ''' MSGVALUE, sends it to the client and keeps it in ViewState.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Each element is a Collection keyed "NAME" and "INNERTEXT"; FnRtnColValue and
    ''' FnChangeColValues find entries by matching "NAME" and read or replace "INNERTEXT".
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    ''' <summary>
    ''' Chooses whether the redirect built in FnGHUToolBarAction carries the extra "&amp;CHILD=YES"
    ''' parameter.
    ''' </summary>
    Dim IsChildPage As Boolean
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Pipe-separated "menu id|screen id|menu path|access rights", read by position through
    ''' FnRetPageHdnVal.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    ''' <summary>
    ''' Holds the toolbar action letter; FnGHUToolBarAction acts only on "G", "H" or "U", and
    ''' FnShowMsgPage resets it to ViewState("PreTBAction") when validation messages come back.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
#Region "ClientButtonCode"
    ''' <summary>
    ''' The G, H and U branches follow one pattern: optionally write an audit row, then either
    ''' redirect to StrAddPageName when the entity is in view mode ("V") or run the matching
    ''' procedure in place. Any other ToolTxt value does nothing.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrAccRights As String
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAccRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim() = "G" Then
                ' blnFrmShowMsg is True when the action is repeated from the message box, so the
                ' audit row is written only on the first pass.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the action is not run here; it is recorded under screen id &
                ' "CALLED", and the redirect target receives the menu, screen, path, rights and
                ' screen type.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage and AsgnDsfldsintoSession
                    ' run, so both see "G" rather than "V".
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False to Response.Redirect does not end the response, so
                        ' execution returns here and leaves the Try normally.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Outside view mode the draft is fetched on this page itself, and the entity
                    ' state is stored afterwards.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "GetIt"
    Private Function FnGetIt()
        Try
            Dim StrGetIt As String
            ' The typed text is upper-cased before lookup, so "ab12" and "AB12" resolve the same
            ' way.
            StrGetIt = Request.Form("txtGetIt").ToUpper()
            Dim ColGetIt As Collection
            ColGetIt = New Collection
            ColGetIt = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' Nothing from FnGetItCommon means no match; focus returns to the text box and nothing
            ' else changes.
            If IsNothing(ColGetIt) Then
                SetFocus("txtGetIt")
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the value VB gives True when it is converted to a number.
                If ColGetIt.Item("HasValues") = -1 Then
                    Dim StrScrnInfo As String
                    ' The current hidden value is saved and put back at the end, so the target
                    ' screen's fields live there only while this block runs.
                    StrScrnInfo = HdnPageQryStrVal.Value
                    ' The four parts are written in the order FnRetPageHdnVal reads them: 1 menu,
                    ' 2 screen, 3 path, 4 rights.
                    HdnPageQryStrVal.Value = ColGetIt.Item("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColGetIt.Item("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColGetIt.Item("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColGetIt.Item("AccessRights")
                    ' The target screen's "CALLED" entry becomes acronym, screen type, mode and
                    ' key fields joined by StrSeperator.
                    Session.Item(ColGetIt.Item("ScreenId") & "CALLED") = ColGetIt.Item("ScrAcronym") + StrSeperator
                    Session.Item(ColGetIt.Item("ScreenId") & "CALLED") += ColGetIt.Item("ScrType") + StrSeperator
                    Session.Item(ColGetIt.Item("ScreenId") & "CALLED") += ColGetIt.Item("Mode") + StrSeperator
                    Session.Item(ColGetIt.Item("ScreenId") & "CALLED") += ColGetIt.Item("KeyFields")
                    Session.Item(ColGetIt.Item("ScreenId") & "PrntTlBarAXN") = ColGetIt.Item("Mode")
                    ' With more than one split part, "EV" and "N" screen types open a new window
                    ' through a startup script built from PageType. Any other type, and any result
                    ' with one part, redirects the current page.
                    If ColGetIt.Item("SplitLength") > 1 Then
                        Dim ObjScrTypeUpper As Object
                        ObjScrTypeUpper = UCase(ColGetIt.Item("ScrType"))
                        If ObjScrTypeUpper = "EV" Then
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", ColGetIt.Item("PageType"))
                        ElseIf ObjScrTypeUpper = "N" Then
                            RegisterStartupScript("OpenNewWindow", ColGetIt.Item("PageType"))
                        Else
                            Response.Redirect(ColGetIt.Item("PageType"), False)
                        End If
                    Else
                        Response.Redirect(ColGetIt.Item("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrScrnInfo
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Other Miscell Sub/Fns"
    ''' <summary>
    ''' Every entry whose NAME matches is updated, not just the first one. The INNERTEXT item is
    ''' removed and added again because a Collection item cannot be reassigned by key. With Append,
    ''' old "AB" plus "C" gives "ABC". A name with no match changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim oldval As Object
            Dim octr As Integer
            For octr = 0 To UBound(ColnEntVar)
                If ColnEntVar(octr).Item("NAME") = ItemName Then
                    oldval = ColnEntVar(octr).Item("INNERTEXT")
                    ColnEntVar(octr).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(octr).Add(oldval + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(octr).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when ColnEntVar
    ''' is Nothing or no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim i As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Counts the child elements of the ERRMSG root that are named MsgType; with none, the function
    ''' falls through to its default False. Element names are case-sensitive, which is why callers
    ''' pass upper-cased names such as "BREXCEPTIONS".
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New Xml.XmlDocument
            XDoc.LoadXml(StrXML)
            Dim errMsg As Xml.XmlNode
            errMsg = XDoc.SelectSingleNode("ERRMSG")
            Dim NoOfOutErross As Integer
            NoOfOutErross = errMsg.SelectNodes(MsgType).Count
            If NoOfOutErross > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Fills the three ByRef outputs from ERRMSG/MSGBOXSET/BTNTYPE, DEFFOCUS and DEFEVENT. A
    ''' missing child element makes .InnerText throw, and the exception is rethrown.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim MsgBoxSet As Xml.XmlElement
            MsgBoxSet = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")

            StrBtnType = MsgBoxSet.Item("BTNTYPE").InnerText
            StrDefFocus = MsgBoxSet.Item("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxSet.Item("DEFEVENT").InnerText
            MsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Button type, default focus and default event come from a MSGBOXSET element when the XML has
    ''' one, and otherwise from the action code. The function then registers a startup script that
    ''' calls FnDispMsg, and may also call FnAfterTBaction or rebuild the toolbar.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim errMsg As Xml.XmlNode
            Dim StrMsg As String
            Dim CallFunction As String
            Dim ScrType As String
            Dim XDoc As New Xml.XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            errMsg = XDoc.SelectSingleNode("ERRMSG")
            Dim StrBtnType As String
            Dim StrDefEvent As String
            Dim StrDefFocus As String
            If errMsg.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' For save-type actions that come back with business-rule exceptions, the
                        ' P038 text is appended to MSGVALUE and the user gets yes/no, with focus
                        ' on yes and default no.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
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
                        ' For "CN" on a page with a child page, the P039 text goes to FnDispMsg as
                        ' a separate message argument; StrRtnErrMsg itself is left as it is.
                        If blnHasChildPage = True Then
                            StrMsg = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' Action "E" with an empty MSGVALUE reloads data through FnRetriveFromDs and returns
            ' before any script is registered.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' Both strings are JavaScript-encoded because they are placed inside single-quoted
            ' literals in the generated script.
            CallFunction = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(StrMsg) & "');"
            ' Screen type comes from ViewState("ScrType") first, then "Y" if there is a child
            ' page, else "N"; the same choice is made in both branches.
            If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                If ViewState("ScrType") <> Nothing Then
                    ScrType = ViewState("ScrType")
                ElseIf blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
                HdnScrType.Value = Trim(ScrType)
                CallFunction = CallFunction & "FnAfterTBaction('" & Trim(ScrType) & "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                ' When validations fail, the toolbar action is set back to the one saved before
                ' this action, and the toolbar is rebuilt for the screen type.
                ToolTxt.Value = ViewState("PreTBAction")
                If ViewState("ScrType") <> Nothing Then
                    ScrType = ViewState("ScrType")
                ElseIf blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
                HdnScrType.Value = Trim(ScrType)
                CallFunction = CallFunction & "objTB.Build('" & Trim(ScrType) & "');" & "objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
            End If
            CallFunction = CallFunction & "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", CallFunction)
            ' The final message XML, including any appended text, is kept in ViewState for the
            ' next postback.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The first element named TagName gets the current MSGVALUE content followed by value. With
    ''' TagName "MSGVALUE", as in the only call here, this appends: "Err1" plus "Continue?" gives
    ''' "Err1Continue?". Setting InnerXml parses value as markup.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xDoc As New Xml.XmlDocument
            xDoc.LoadXml(XMLStr)
            Dim xNode As Xml.XmlElement
            xNode = xDoc.GetElementsByTagName(TagName).Item(0)
            xNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Searches the whole document, not just the root's children, and returns the inner XML of the
    ''' first element found, or "" when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xDoc As New Xml.XmlDocument
            xDoc.LoadXml(Str)
            Dim xNodeList As Xml.XmlNodeList
            xNodeList = xDoc.GetElementsByTagName(TagName)
            If xNodeList.Count > 0 Then
                Return xNodeList.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The position is 1-based. For "M1|S2|P|RW", position 2 gives "S2", and position 5 gives ""
    ''' because the split array has only 4 parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim Strarr(4) As String
            Strarr = Split(Value, "|")
            If Strarr.Length < ForMenuOrScreenOrPathOrRights Then
                Return ""
            Else
                Return Strarr(ForMenuOrScreenOrPathOrRights - 1)
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' Passes the session's UNQID along with the screen id and key fields to objUIFunctions
            ' and returns its result unchanged.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
