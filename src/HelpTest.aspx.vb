Imports System.Web.UI
Imports System.Web
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Language code passed to objTdll.FNReadResource when FnShowMsgPage reads the P038 and P039
    ''' message texts.
    ''' </summary>
    Dim strlang As String
    ''' <summary>
    ''' XML text with an ERRMSG root that FnShowMsgPage parses. It may have resource text appended
    ''' to its MSGVALUE before it is shown and saved in ViewState.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Each element is a Collection keyed "NAME" and "INNERTEXT". FnChangeColValues and
    ''' FnRtnColValue scan it by NAME in index order.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' Sent as the SCRTYP query value when FnGHUToolBarAction redirects to the add page.
    ''' </summary>
    Dim StrScrType As String
    ''' <summary>
    ''' When True, the redirects in FnGHUToolBarAction also add CHILD=YES to the query string.
    ''' </summary>
    Dim IsChildPage As Boolean

    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Pipe-separated menu id, screen id, menu path and access rights, read by position 1 to 4
    ''' through FnRetPageHdnVal.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Set by FnShowMsgPage to the same screen type it passes to the client toolbar script.
    ''' </summary>
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnGHUToolBarAction 
    '	DESCRIPTION :This function handles the Get Draft, History and Get Unauthorised toolbar actions
    '---------------------------------------------------------------------------
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' The branch is chosen by the trimmed ToolTxt value: "G" is draft, "H" is history, "U" is
        ' unauthorised. Any other value does nothing.
        Try
            ' For a hidden value "M1|S2|P|RW" these become StrMnuId "M1", StrScrId "S2",
            ' StrMntPath "P" and StrAccessRights "RW". A missing position gives "".
            Dim StrMnuId, StrScrId, StrMntPath, StrAccessRights As String
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMntPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAccessRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                ' An audit row is written only when blnFrmShowMsg is False.
                If Not blnFrmShowMsg Then 'Insert to Audit Trial          
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode ("V") the action is not run here. The session key screen id plus
                ' "CALLED" gets the action letter, and the page redirects to StrAddPageName. In
                ' any other mode the action runs in place.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    ' Storage and session are updated before the redirect. Redirect with False
                    ' does not end the response, so the rest of the page lifecycle still runs
                    ' afterwards.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' The tag is set to "G" before ProcGetDraftAction runs, so anything that
                    ' procedure reads from the collection already shows the new tag.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then 'Insert to Audit Trial
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then 'Insert to Audit Trial
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccessRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMntPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If

        Catch
            ' Throw with no argument rethrows the same exception with its stack trace. Every Catch
            ' in this class does only this.
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnGetIt
    '   DESCRIPTION : It will check the access rights and submit values of the screen if value is passed to getit
    '---------------------------------------------------------------------------
    Private Function FnGetIt()
        Try
            Dim ActTxt As String
            Dim strSubmitValue As String

            ' The typed code is uppercased before the lookup.
            ActTxt = Request.Form("txtGetIt").ToUpper
            Dim clnGetItValues As New Collection
            ' The lookup gets the typed code, the current screen id (position 2), the user id and
            ' the job role from session. A Nothing result returns focus to the text box and
            ' nothing else happens.
            clnGetItValues = objUIFunctions.FnGetItCommon(ActTxt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(clnGetItValues) Then
                Call SetFocus("txtGetIt")
                Exit Function
            End If
            ' This is set before HasValues is checked, so it is recorded even when the lookup
            ' finds no target.
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the numeric value of VB's True.
            If clnGetItValues("HasValues") = -1 Then
                ' The page's own hidden value is saved here and restored after the session writes
                ' and redirect setup, so the page keeps its original value.
                strSubmitValue = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = clnGetItValues("MnuId") + "|"
                HdnPageQryStrVal.Value += clnGetItValues("ScreenId") + "|"
                HdnPageQryStrVal.Value += clnGetItValues("MenuPath") + "|"
                HdnPageQryStrVal.Value += clnGetItValues("AccessRights")
                ' The target screen's CALLED entry is built as acronym, type, mode and key fields
                ' joined by StrSeperator. For example "AB", "N", "V", "K1" becomes "AB", sep, "N",
                ' sep, "V", sep, "K1". FnGHUToolBarAction writes the same key family with a single
                ' letter.
                Session(clnGetItValues("ScreenId") & "CALLED") = clnGetItValues("ScrAcronym") + StrSeperator
                Session(clnGetItValues("ScreenId") & "CALLED") += clnGetItValues("ScrType") + StrSeperator
                Session(clnGetItValues("ScreenId") & "CALLED") += clnGetItValues("Mode") + StrSeperator
                Session(clnGetItValues("ScreenId") & "CALLED") += clnGetItValues("KeyFields")
                Session(clnGetItValues("ScreenId") & "PrntTlBarAXN") = clnGetItValues("Mode")
                ' When SplitLength is above 1, types "EV" and "N" open through a registered
                ' startup script taken from PageType, and "EV" also sets evScrType. Every other
                ' case redirects to PageType.
                If clnGetItValues("SplitLength") > 1 Then
                    Select Case UCase(clnGetItValues("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", CStr(clnGetItValues("PageType")))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", CStr(clnGetItValues("PageType")))
                        Case Else
                            Response.Redirect(clnGetItValues("PageType"), False)
                    End Select
                Else
                    Response.Redirect(clnGetItValues("PageType"), False)
                End If
                HdnPageQryStrVal.Value = strSubmitValue
            End If
        Catch
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnChangeColValues
    '	DESCRIPTION : This procedure is responsibele to change 
    '                 values of evEntVar Collection Mannualy     
    '---------------------------------------------------------------------------
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' A VB Collection item cannot be replaced by key, so INNERTEXT is removed and added again.
        ' Every entry with a matching NAME is changed, not only the first.
        Try
            Dim Count, RevCount As Integer
            Dim StrTemp As Object
            RevCount = UBound(ColnEntVar)
            For Count = 0 To RevCount
                If ColnEntVar(Count).Item("NAME") = ItemName Then
                    StrTemp = ColnEntVar(Count).Item("INNERTEXT")
                    ColnEntVar(Count).Remove("INNERTEXT")
                    ' With Append, "AB" plus "C" stores "ABC". Without it, "C" replaces the old
                    ' value.
                    If Append Then
                        ColnEntVar(Count).Add(StrTemp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(Count).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. Returns "" when the array is
    ''' Nothing or no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim Count, RevCount As Integer
            If Not IsNothing(ColnEntVar) Then
                RevCount = UBound(ColnEntVar)
                For Count = 0 To RevCount
                    If ColnEntVar(Count).Item("NAME") = ItemName Then
                        Return ColnEntVar(Count).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Counts the direct child elements of the ERRMSG root named MsgType. Callers pass uppercased
    ''' names such as "BREXCEPTIONS". Returns True for one or more; otherwise it falls through to
    ''' the default False. XML without an ERRMSG root raises.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim ObjXmlDoc As Xml.XmlDocument = New Xml.XmlDocument
            Dim ObjXmlNode As Xml.XmlNode
            Dim NodeCount As Integer
            ObjXmlDoc.LoadXml(StrXML)
            ObjXmlNode = ObjXmlDoc.SelectSingleNode("ERRMSG")
            NodeCount = ObjXmlNode.SelectNodes(MsgType).Count
            If NodeCount > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnMsgBoxSettings
    '   DESCRIPTION : This procedure reads the message box settings from the Xml Document
    '	PARAMETERS: 
    '	         XDoc - Xml Document
    '            StrBtnType - MsgBoxType
    '            StrDefFocus -
    '            StrDefEvent  
    '---------------------------------------------------------------------------
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        ' Item(name) returns the first child element with that name. The three values are returned
        ' through the ByRef arguments, and a missing element raises.
        Try
            Dim RootNode As Xml.XmlElement
            RootNode = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = RootNode.Item("BTNTYPE").InnerText
            StrDefFocus = RootNode.Item("DEFFOCUS").InnerText
            StrDefEvent = RootNode.Item("DEFEVENT").InnerText
            RootNode = Nothing
        Catch
            Throw
        End Try
    End Function
    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnShowMsgPage
    '   DESCRIPTION : It will display Message pages bases the action 
    '   PARAMETERS: Action - What action
    '               AfterTbAction - After Tool Bar Action Incase of Any Fwd key Triger it is set to True
    '---------------------------------------------------------------------------
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrDefFocus, StrDefEvent, StrBtnType, StrChildMsg, StrErrMsg As String
            Dim ObjXmlDoc As Xml.XmlDocument = New Xml.XmlDocument
            Dim ObjXmlNode As Xml.XmlNode
            Dim StrScrTyp As String
            ' The stored message XML is parsed here and again inside each helper below, because
            ' every helper takes the raw string.
            ObjXmlDoc.LoadXml(StrRtnErrMsg)
            ObjXmlNode = ObjXmlDoc.SelectSingleNode("ERRMSG")

            ' An explicit MSGBOXSET block overrides all the defaults chosen by action code below.
            If ObjXmlNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(ObjXmlDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    ' For C, A and E, business-rule exceptions turn the box into a yes/no
                    ' question. The P038 text is appended to MSGVALUE, focus goes to yes and the
                    ' default event is no.
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    ' For CN on a page with a child page, the box is yes/no and shows P039 as the
                    ' child message. Action codes not listed leave all three settings Nothing, and
                    ' JavaScriptStringEncode turns Nothing into an empty string.
                    Case "CN"
                        If blnHasChildPage Then
                            StrChildMsg = objTdll.FNReadResource("P039", strlang, "MSG")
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

            ' For E with an empty MSGVALUE, no box is shown and FnRetriveFromDs runs instead. And
            ' evaluates both sides, so FnGetTagValue parses the XML for every action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            Else
                ' The script tag opened here is closed below, after any toolbar call is added.
                ' Every value is JavaScript-string encoded before it goes into the quoted
                ' arguments.
                StrErrMsg = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & HttpUtility.JavaScriptStringEncode(StrDefEvent) & "','" & HttpUtility.JavaScriptStringEncode(StrChildMsg) & "');"
                ' After a toolbar action with a PROCESS node, the screen type is the ViewState
                ' value if one is set, else "Y" for a page with a child page, else "N". An empty
                ' stored value counts as absent in this comparison.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If ViewState("ScrType") <> Nothing Then
                        StrScrTyp = ViewState("ScrType")
                    ElseIf True = blnHasChildPage Then
                        StrScrTyp = "Y"
                    Else
                        StrScrTyp = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrTyp)
                    StrErrMsg = StrErrMsg + "FnAfterTBaction('" & HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' On validation messages the toolbar action goes back to the one saved in
                    ' ViewState, and the client toolbar is rebuilt for that screen type.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        StrScrTyp = ViewState("ScrType")
                    ElseIf True = blnHasChildPage Then
                        StrScrTyp = "Y"
                    Else
                        StrScrTyp = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrTyp)
                    StrErrMsg = StrErrMsg + "objTB.Build('" & HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) & "');objTB.fnChangeTBBtn('" & HttpUtility.JavaScriptStringEncode(Trim(StrScrTyp)) & "');"
                End If
                StrErrMsg = StrErrMsg + "</SCRIPT>"
                ' The script is registered under the key "ErrorMsg", and a second registration
                ' with the same key in one request is ignored.
                RegisterStartupScript("ErrorMsg", StrErrMsg)
                ' The final message, including any appended resource text, is kept in ViewState
                ' for later postbacks.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnSetTagValue 
    '   DESCRIPTION :It replaces the Given tagname with given value of given xmlstring 
    '---------------------------------------------------------------------------
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        ' The new content of the first TagName element is always the current MSGVALUE text plus
        ' value, even when TagName is another tag. With "Rule failed." and resource text "
        ' Continue?", the result is "Rule failed. Continue?".
        Try
            Dim ObjXmlDoc As New Xml.XmlDocument
            ObjXmlDoc.LoadXml(XMLStr)
            Dim ObjNode As Xml.XmlElement
            ObjNode = ObjXmlDoc.GetElementsByTagName(TagName).Item(0)
            ' InnerXml parses the combined text as markup, so the value must be well-formed XML
            ' text. A missing tag leaves ObjNode Nothing and raises.
            ObjNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return ObjXmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnGetTagValue 
    '   DESCRIPTION :It returns the inner xml of the first element with the given tagname
    '               from the Given xml
    '---------------------------------------------------------------------------
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        ' Searches every depth and takes only the first match. InnerXml returns markup, so child
        ' tags and escaped entities come back as written.
        Try
            Dim RowValue As String
            Dim ObjXmlDoc As New Xml.XmlDocument
            Dim objNds As Xml.XmlNodeList
            ObjXmlDoc.LoadXml(Str)
            objNds = ObjXmlDoc.GetElementsByTagName(TagName)
            If objNds.Count > 0 Then
                RowValue = objNds(0).InnerXml
            Else
                RowValue = ""
            End If
            Return RowValue
        Catch
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '   PROPERTY: 	FnRetPageHdnVal
    '	DESCRIPTION : To retrive item from  Value. Based the position given in 
    '                 ForMenuOrScreenOrPath
    '   PARAMETERS:Value- With scm menu, screen and related other values pipe seperated
    '              ForMenuOrScreenOrPathOrRights - Position of the Values to retrive
    '---------------------------------------------------------------------------
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        ' The position is 1-based. For "M1|S2|P|RW", position 4 gives index 3, "RW", and position
        ' 5 gives "". An empty Value splits into one empty element, so position 1 gives "".
        Try
            Dim strAryQryStr(4) As String
            strAryQryStr = Split(Value, "|")
            If strAryQryStr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return strAryQryStr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    '---------------------------------------------------------------------------
    '	PROPERTY: 	FnGetUnAuthorizedId 
    '   DESCRIPTION :This function is to Retrive ID of Unauthorized records
    '	RETURN : UnAuthorizedId
    '---------------------------------------------------------------------------
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        ' The lookup is keyed by the session's UNQID together with the screen id and key fields.
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try

    End Function

End Class
End Namespace
