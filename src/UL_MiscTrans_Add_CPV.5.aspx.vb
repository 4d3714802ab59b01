Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Data.SqlClient
Imports FAS.DB
Imports FAS.OM
Imports WELNONO.clsUIFunctions
Imports System.Web

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

#Region "Global Declarations"

#End Region

#Region "ToolBar"

    'Processing toolbar getdraft, history, unauthorised
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' HdnPageQryStrVal holds "menu|screen|path|rights", and FnRetPageHdnVal returns
            ' segments by 1-based position. For "M1|S2|P3|R4", strMenuId is "M1" and strRights is
            ' "R4"; a missing segment comes back as "".
            Dim strMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Only the toolbar codes "G", "H" and "U" are handled. Any other ToolTxt value falls
            ' through and does nothing.
            If ToolTxt.Value.Trim() = "G" Then
                ' The audit row is written only when blnFrmShowMsg is False. It records the menu
                ' id (segment 1), today's date in Global_asax.DateFormat and the action name.
                If Not blnFrmShowMsg Then      'Audit Trail Insert
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' When the operation tag is "V", the action is not run here. The requested code is
                ' stored in Session under the screen id plus "CALLED", the entity collection and
                ' dataset fields are saved, and the add page is loaded with the same menu, screen,
                ' path and rights values. Saving happens before the redirect so the next request
                ' can read it.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' Child pages get an extra CHILD=YES query value. Because Redirect is called
                    ' with False, the response is not ended and execution continues after this
                    ' call.
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' The tag is set to "G" before ProcGetDraftAction runs. Storage and session
                    ' copies are taken after it, so they reflect the state the action leaves.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If Not blnFrmShowMsg Then      'Audit Trail Insert
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' Same flow as the draft branch, with "H" as the stored code and
                ' ProcGetHistoryAction as the in-place action.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                If Not blnFrmShowMsg Then      'Audit Trail Insert
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' Same flow again, with "U" and ProcGetUnauthorised.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strRights & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&SCRTYP=" & StrScrType, False)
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

#Region " Related Get It Search"

    Private Function FnGetIt()
        Try
            ' The typed search text is upper-cased and passed, with the current screen id, user id
            ' and job role, to FnGetItCommon. That call decides the target screen.
            Dim strSearchInitiatedFrom As String = Request.Form("txtGetIt").ToUpper
            Dim colGetItSearchResult As Collection
            colGetItSearchResult = New Collection
            colGetItSearchResult = objUIFunctions.FnGetItCommon(strSearchInitiatedFrom, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))
            ' No result leaves the page as it is and puts focus back in the search box.
            If IsNothing(colGetItSearchResult) Then
                Call SetFocus("txtGetIt")
            Else
                ' BtnTriggered is set whenever a result collection exists, even when HasValues is
                ' not -1.
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the integer value of VB True, so this branch runs only when the search
                ' reports a match.
                If colGetItSearchResult.Item("HasValues") = -1 Then
                    ' The hidden field is temporarily filled with the target's
                    ' "menu|screen|path|rights" and restored from strTemp afterwards. This works
                    ' because Redirect(…, False) lets execution reach the restore line.
                    Dim strTemp As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = colGetItSearchResult("MnuId") + "|"
                    HdnPageQryStrVal.Value += colGetItSearchResult("ScreenId") + "|"
                    HdnPageQryStrVal.Value += colGetItSearchResult("MenuPath") + "|"
                    HdnPageQryStrVal.Value += colGetItSearchResult("AccessRights")
                    ' The target's "CALLED" entry holds four values joined by StrSeperator:
                    ' acronym, screen type, mode and key fields. This differs from the
                    ' single-letter code stored by the toolbar handler.
                    Session.Item(colGetItSearchResult("ScreenId") & "CALLED") = colGetItSearchResult("ScrAcronym") + StrSeperator
                    Session.Item(colGetItSearchResult("ScreenId") & "CALLED") += colGetItSearchResult("ScrType") + StrSeperator
                    Session.Item(colGetItSearchResult("ScreenId") & "CALLED") += colGetItSearchResult("Mode") + StrSeperator
                    Session.Item(colGetItSearchResult("ScreenId") & "CALLED") += colGetItSearchResult("KeyFields")

                    Session.Item(colGetItSearchResult("ScreenId") & "PrntTlBarAXN") = colGetItSearchResult("Mode")

                    ' With SplitLength above 1, screen types "EV" and "N" get PageType registered
                    ' as a startup script, not a redirect. Only "EV" also sets evScrType. Every
                    ' other case redirects to PageType.
                    If colGetItSearchResult("SplitLength") > 1 Then
                        If UCase(colGetItSearchResult("ScrType")) = "EV" Then
                            Session.Item("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", colGetItSearchResult("PageType"))
                        ElseIf UCase(colGetItSearchResult("ScrType")) = "N" Then
                            RegisterStartupScript("OpenNewWindow", colGetItSearchResult("PageType"))
                        Else
                            Response.Redirect(colGetItSearchResult("PageType"), False)
                        End If
                    Else
                        Response.Redirect(colGetItSearchResult("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = strTemp
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Field Service Functions "

    ''' <summary>
    ''' ColnEntVar is an array of Collections keyed "NAME" and "INNERTEXT". Every element whose NAME
    ''' matches is updated, not just the first. No match leaves everything unchanged. Unlike
    ''' FnRtnColValue, there is no Nothing check here, so the array must already exist.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim index As Integer
            Dim tempvalue
            For index = 0 To UBound(ColnEntVar)
                If ColnEntVar(index).Item("NAME") = ItemName Then
                    tempvalue = ColnEntVar(index).Item("INNERTEXT")
                    ' Collection items cannot be assigned, so the value is removed and re-added
                    ' under the same key. With Append, the old and new text are joined, for
                    ' example "AB" + "C" gives "ABC".
                    ColnEntVar(index).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(index).Add(tempvalue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(index).Add(ItemValue, "INNERTEXT")
                    End If

                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first element whose NAME matches. It returns "" when nothing
    ''' matches or when ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim index, upperbound As Integer
            If Not IsNothing(ColnEntVar) Then
                upperbound = UBound(ColnEntVar)
                For index = 0 To upperbound
                    If ColnEntVar(index).Item("NAME") = ItemName Then
                        Return ColnEntVar(index).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    'checks for the message type exists or not from the received xml
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        ' Parses the XML and counts children named MsgType under the root ERRMSG element. Any
        ' count above zero gives True; otherwise the function's default False is returned. If
        ' there is no ERRMSG root, Nod is Nothing and the next line throws. Callers pass
        ' upper-cased names such as "BREXCEPTIONS".
        Dim XDoc As New XmlDocument
        Dim Nod As XmlNode
        Dim ListFields As XmlNodeList
        Dim retValue As Integer
        Try
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            Nod = XDoc.SelectSingleNode("ERRMSG")
            ListFields = Nod.SelectNodes(MsgType)
            retValue = ListFields.Count
            If retValue > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

    'if message box settings are included in xml then use them
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        ' Fills the three ByRef outputs from ERRMSG/MSGBOXSET. The node indexer returns the first
        ' child element of that name, so a missing BTNTYPE, DEFFOCUS or DEFEVENT child makes
        ' InnerText throw.
        Try
            Dim nod As XmlNode = XDoc.SelectSingleNode("ERRMSG")
            nod = nod("MSGBOXSET")
            StrBtnType = nod("BTNTYPE").InnerText
            StrDefFocus = nod("DEFFOCUS").InnerText
            StrDefEvent = nod("DEFEVENT").InnerText
            nod = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the client script that shows StrRtnErrMsg through FnDispMsg. Settings inside the XML
    ''' win; otherwise button type, focus and default event depend on the action code.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim XDoc As New XmlDocument
            Dim Nod As XmlNode
            Dim strTemp As String
            Dim strScript As String
            Dim StrBtnType, StrDefEvent, StrDefFocus As String
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            Nod = XDoc.SelectSingleNode("ERRMSG")
            If Nod.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    ' For these actions, business-rule exceptions append resource P038 to MSGVALUE
                    ' and turn the box into yes/no, with focus on yes and default no.
                    Case "C", "A", "E"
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
                    ' For CN on a page with a child page, resource P039 goes into strTemp, which
                    ' becomes FnDispMsg's last argument.
                    Case "CN"
                        If blnHasChildPage = True Then
                            strTemp = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' An "E" action with an empty MSGVALUE shows nothing. It calls FnRetriveFromDs and
            ' exits before any script is registered or ViewState is saved. Because And evaluates
            ' both sides, the XML is parsed even for other actions.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            Else
                ' The message and strTemp are escaped for a JavaScript string literal; the button,
                ' focus and event values are inserted as they are. The script tag stays open until
                ' the closing tag is appended below.
                strScript = "<SCRIPT language='javascript'>" & _
                               "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(strTemp) & "');"
            End If
            Dim ScrType As String
            ' ScrType comes from ViewState when set, else "Y" for pages with a child page, else
            ' "N". PROCESS entries after a toolbar action take precedence over VALIDATIONS
            ' entries.
            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                If Me.ViewState("ScrType") <> Nothing Then
                    ScrType = Me.ViewState("ScrType")
                ElseIf blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
                HdnScrType.Value = Trim(ScrType)
                strScript += "FnAfterTBaction('" & Trim(ScrType) & "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                ' On validation messages, the previous toolbar action is put back in ToolTxt and
                ' the toolbar is rebuilt for the screen type.
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If Me.ViewState("ScrType") <> Nothing Then
                    ScrType = Me.ViewState("ScrType")
                ElseIf blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
                HdnScrType.Value = Trim(ScrType)
                strScript += "objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
            End If
            strScript += "</SCRIPT>"
            ' The script is registered under the key "ErrorMsg", so one registration per request
            ' takes effect. The message is then kept in ViewState for the next postback.
            RegisterStartupScript("ErrorMsg", strScript)
            Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The first TagName element's content becomes the current MSGVALUE text plus value. The prefix
    ''' is read from MSGVALUE whatever TagName is. For example, "Failed." plus "Continue?" gives
    ''' "Failed.Continue?".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(XMLStr)
            Dim XmlNode As XmlElement = xmlDoc.GetElementsByTagName(TagName).Item(0)
            XmlNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = xmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner markup of the first element with this name anywhere in the document, or ""
    ''' if there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(Str)
            Dim xmlNode As XmlNodeList = xmlDoc.GetElementsByTagName(TagName)
            If (xmlNode.Count > 0) Then
                Return (xmlNode.Item(0).InnerXml)
            Else
                Return ("")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Position is 1-based. For "a|b|c|d", 2 gives "b" and 5 gives "" because Split yields only
    ''' four items. The Dim Arr(4) sizing is replaced by Split's result.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim Arr(4) As String
            Arr = Split(Value, "|")
            If Arr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return (Arr(ForMenuOrScreenOrPathOrRights - 1))
            Else
                Return ("")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the shared UI functions, adding the session's UNQID to the screen id and key
    ''' fields.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
