Imports System.Web
Namespace WELNONO
Partial Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the GetDraft (G), History (H) and GetUnauthorised (U) toolbar actions read from
    ''' ToolTxt. Each branch writes an audit entry unless blnFrmShowMsg is set, then sets evOprtnTag
    ''' to the action letter. If the current tag is "V", it saves the entity collection and dataset
    ''' fields and redirects to the add page. Otherwise it runs the action's Proc routine on this
    ''' page and then saves the state.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' The four values come from the pipe-separated hidden field, in positions 1 to 4. For
            ' example, "M1|S2|P3|RW" gives page M1, screen S2, path P3 and rights RW.
            Dim G_PageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim G_SCR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim G_MPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim G_AccessRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then       'GetDraft
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                If FnRtnColValue("evOprtnTag") = "V" Then ''IF View Screen is present
                    ' HttpSessionState.Add replaces any existing entry, so the key
                    ' "<screen>CALLED" holds the latest action letter for the target page to read.
                    Session.Add(G_SCR & "CALLED", "G") ''INTIGARATION CASE NO-9 CH95
                    FnChangeColValues("evOprtnTag", "G")
                    ' State is stored before the redirect because the add page runs in a new
                    ' request and can only rebuild the entity from storage and session.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' Passing False to Redirect lets the current request finish instead of
                    ' throwing ThreadAbortException. CHILD=YES is added only when this page is a
                    ' child page.
                    If IsChildPage Then Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' On a non-view screen the draft is loaded here. The stored state is saved
                    ' after the procedure, so it reflects the loaded data.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then ''For History action
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                If FnRtnColValue("evOprtnTag") = "V" Then ''IF View Screen is present
                    Session.Add(G_SCR & "CALLED", "H") ''INTIGARATION CASE NO-9 CH95
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ' Same pattern as GetDraft, but the history procedure fills the screen.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then ''FOR GET UNAUTHORISED action
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                If FnRtnColValue("evOprtnTag") = "V" Then ''IF View Screen is present
                    Session.Add(G_SCR & "CALLED", "U") ''INTIGARATION CASE NO-9 CH95
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & G_AccessRights & "&MID=" & G_PageName & "&SCR=" & G_SCR & "&MPT=" & G_MPT & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ' Same pattern as GetDraft, but the unauthorised-record procedure fills the
                    ' screen.
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Jumps to another screen from the code typed in txtGetIt. The posted text is upper-cased and
    ''' resolved by FnGetItCommon against the current screen, user and job role. A Nothing result
    ''' means the lookup failed, so focus returns to the text box.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrGetIt As String = Request.Form.Item("txtGetIt").ToUpper ''Get The Text from the Control VALIDATION
            Dim ColnGetItScr As New Collection
            ColnGetItScr = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ColnGetItScr) = True Then SetFocus("txtGetIt") : Exit Function
            Session.Item("BtnTriggered") = "btnGetIt"
            ' HasValues is compared with -1 because VB stores True as -1 when it is kept as a
            ' number.
            If ColnGetItScr("HasValues") = -1 Then '-1 is for True value, If File is available
                ' The hidden query-string field is briefly replaced with the target screen's four
                ' pipe-separated values. It is put back after the redirect or script registration.
                Dim strOldPageQstr As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ColnGetItScr("MnuId") + "|"
                HdnPageQryStrVal.Value += ColnGetItScr("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColnGetItScr("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColnGetItScr("AccessRights")
                ' The CALLED session value for the target screen is built as acronym, type, mode
                ' and key fields, joined by StrSeperator.
                Session.Item(ColnGetItScr("ScreenId") & "CALLED") = ColnGetItScr("ScrAcronym") + StrSeperator 'session name should be like BG0 //BG0
                Session.Item(ColnGetItScr("ScreenId") & "CALLED") += ColnGetItScr("ScrType") + StrSeperator 'session name should be like BG0 //BG0
                Session.Item(ColnGetItScr("ScreenId") & "CALLED") += ColnGetItScr("Mode") + StrSeperator 'session name should be like BG0 //BG0
                Session.Item(ColnGetItScr("ScreenId") & "CALLED") += ColnGetItScr("KeyFields")
                Session.Item(ColnGetItScr("ScreenId") & "PrntTlBarAXN") = ColnGetItScr("Mode")
                ' When SplitLength is over 1, screen types "EV" and "N" open the target in a new
                ' window through a startup script, and any other type redirects. When SplitLength
                ' is 1 or less, the code always redirects.
                If ColnGetItScr("SplitLength") > 1 Then
                    If UCase(ColnGetItScr("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", ColnGetItScr("PageType"))
                    ElseIf UCase(ColnGetItScr("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", ColnGetItScr("PageType"))
                    Else
                        Response.Redirect(ColnGetItScr("PageType"), False)
                    End If
                Else
                    Response.Redirect(ColnGetItScr("PageType"), False)
                End If
                HdnPageQryStrVal.Value = strOldPageQstr
            End If
        Catch
            Throw
        End Try
NoFileCntnAdd:
    End Function


    ''' <summary>
    ''' Sets the INNERTEXT of every entry in ColnEntVar whose NAME equals ItemName. When Append is
    ''' True, ItemValue is added to the end of the old text instead of replacing it.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim TmpValue As Object
            For TmpItemCnt As Integer = 0 To UBound(ColnEntVar)
                If ColnEntVar(TmpItemCnt).Item("NAME") = ItemName Then
                    TmpValue = ColnEntVar(TmpItemCnt).Item("INNERTEXT")
                    ' A VB Collection item cannot be reassigned in place, so the old value is
                    ' removed and the new one is added back under the same "INNERTEXT" key.
                    ColnEntVar(TmpItemCnt).Remove("INNERTEXT")
                    If Append = True Then ColnEntVar(TmpItemCnt).Add(TmpValue + ItemValue, "INNERTEXT") Else ColnEntVar(TmpItemCnt).Add(ItemValue, "INNERTEXT")
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns INNERTEXT of the first entry whose NAME matches. It returns an empty string when
    ''' nothing matches or ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim TmpCntr As Integer, TmpUpper As Integer
            If Not IsNothing(ColnEntVar) Then
                TmpUpper = UBound(ColnEntVar)
                For TmpCntr = 0 To TmpUpper
                    If ColnEntVar(TmpCntr).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(TmpCntr).Item("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Checks whether the root ERRMSG element has at least one direct child named MsgType. XML
    ''' names are case-sensitive, so callers pass the upper-case form. If no child is found, the
    ''' function returns False by default.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            Xdoc.LoadXml(StrXML)
            Dim ErrMsg As System.Xml.XmlNode = Xdoc.SelectSingleNode("ERRMSG")
            Dim NodeCount As Integer = ErrMsg.SelectNodes(MsgType).Count
            If NodeCount > 0 Then Return True
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads the button type, default focus and default event from ERRMSG/MSGBOXSET and returns
    ''' them through the ByRef parameters.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim xmlErrMsg As System.Xml.XmlNode = XDoc.SelectSingleNode("ERRMSG")
            Dim xmlMsgBoxSet As System.Xml.XmlElement = xmlErrMsg("MSGBOXSET")
            StrBtnType = xmlMsgBoxSet("BTNTYPE").InnerText
            StrDefFocus = xmlMsgBoxSet("DEFFOCUS").InnerText
            StrDefEvent = xmlMsgBoxSet("DEFEVENT").InnerText
            xmlMsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds the client-side message box for StrRtnErrMsg and registers it as a startup script.
    ''' Settings given in the XML win over the per-action defaults chosen below.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrScript As String, StrDefEvent As String, StrDefFocus As String, StrBtnType As String, CntnScrType As String
            Dim Xdoc As New System.Xml.XmlDocument
            Xdoc.LoadXml(StrRtnErrMsg)
            Dim ErrMsg As System.Xml.XmlNode = Xdoc.SelectSingleNode("ERRMSG")
            If ErrMsg.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(Xdoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    ' Navigation, view and retrieval actions only need an OK box.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                    Case "C", "A", "E" 'FOR COMMIT, AUTHORISE & DELETE
                        ' For commit, authorise and delete, business-rule exceptions turn the box
                        ' into a yes/no prompt. Resource P038's text is added to the message,
                        ' focus starts on yes, and the default event is no.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno" : StrDefFocus = "yes" : StrDefEvent = "no"
                        Else
                            StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                        End If
                    Case "CN" '' for close and new
                        ' For close-and-new on a page with a child, resource P039's text is passed
                        ' to FnDispMsg as its last argument and a yes/no box is shown.
                        If blnHasChildPage Then
                            CntnScrType = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno" : StrDefFocus = "yes" : StrDefEvent = "yes"
                        Else
                            StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                        End If
                End Select
            End If

            ' An E action with an empty MSGVALUE means there is nothing to report, so the data is
            ' reloaded from the dataset and no script is registered.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If
            ' Both the XML message and the extra text go through JavaScriptStringEncode because
            ' they are placed inside single-quoted JavaScript string literals.
            StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(CntnScrType) & "');"
            Dim TBScrType As String '' purpose -To Retriving changed Screen Type Then it setvalue in screen Type hidden field
            ' After a toolbar action that returned a PROCESS node, the screen type is taken from
            ' ViewState. If that value is missing or empty, it falls back to "Y" with a child page
            ' or "N" without one. The client is then told through FnAfterTBaction.
            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                If Not (Me.ViewState("ScrType")) = Nothing Then
                    TBScrType = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        TBScrType = "Y"
                    Else
                        TBScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(TBScrType)
                StrScript = StrScript + "FnAfterTBaction('" + Trim(TBScrType) + "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                ' On validation messages the toolbar returns to the action it had before, and the
                ' client toolbar is rebuilt for the same screen type.
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If Not (Me.ViewState("ScrType")) = Nothing Then
                    TBScrType = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        TBScrType = "Y"
                    Else
                        TBScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(TBScrType)
                StrScript = StrScript + "objTB.Build('" + Trim(TBScrType) + "');objTB.fnChangeTBBtn('" + Trim(TBScrType) + "');"
            End If

            StrScript = StrScript + "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrScript)
            ' The message is kept in ViewState so it is still there on the next postback.
            Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Loads XMLStr and replaces the content of the first TagName element. The new content is the
    ''' current MSGVALUE text followed by value. The only caller passes "MSGVALUE", which appends
    ''' value to the message.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            Xdoc.LoadXml(XMLStr)
            Dim XMLELE As System.Xml.XmlElement
            XMLELE = CType(Xdoc.GetElementsByTagName(TagName).Item(0), System.Xml.XmlElement)
            XMLELE.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return Xdoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or an
    ''' empty string when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            Xdoc.LoadXml(Str)
            Dim XNodList As System.Xml.XmlNodeList
            XNodList = Xdoc.GetElementsByTagName(TagName)
            If XNodList.Count > 0 Then
                Return (XNodList.Item(0).InnerXml)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Positions start at 1. A position past the number of pipe-separated parts returns an empty
    ''' string, so "A|B" with position 3 gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim Strarr(4) As String
            Strarr = Split(Value, "|")
            If Strarr.Length >= ForMenuOrScreenOrPathOrRights Then Return Strarr(ForMenuOrScreenOrPathOrRights - 1) Else Return ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the session's unique id together with the screen id and key fields to
    ''' FnGetUnAuthorizedId on objUIFunctions, and returns its result.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
