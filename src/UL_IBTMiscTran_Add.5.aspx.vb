Imports System.Xml
Namespace WELNONO
Partial Public Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page
    ''//End Of Decalaration

#Region " Web Form Designer Generated Code "

#End Region
#Region "Modified - 1930"
    ''' <summary>
    ''' Handles the G, H and U toolbar actions. The three branches are alike and differ only in the
    ''' letter, the audit label and the routine they run. When the entity's operation tag is still
    ''' "V", the new letter is written into the tag and the entity and dataset state are stored. The
    ''' page then redirects to the add page and carries the same menu, screen, path and rights
    ''' values, so the action runs there. In any other mode the action runs in place on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMNU_ID As String
            Dim StrSCR_ID As String
            Dim StrMNU_PTH As String
            Dim StrACC_RHTS As String

            ' HdnPageQryStrVal holds "menu|screen|path|rights", and these four calls read
            ' positions 1 to 4 of that pipe-delimited string.
            StrMNU_ID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrSCR_ID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMNU_PTH = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrACC_RHTS = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim = "G" Then
                ' The audit row is skipped when the call comes from the message display path, so
                ' one user action is not audited twice.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The requested action is recorded under "<screen id>CALLED" so the add page
                    ' can tell which toolbar action brought it there.
                    Session.Add(StrSCR_ID & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage and AsgnDsfldsintoSession
                    ' run, so the stored state carries the new mode rather than "V".
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Passing False to Redirect lets the request finish normally instead of
                        ' aborting the thread. The CHILD=YES flag is added only for child pages.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                                & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                                & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                               & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                               & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Here the page is already in an edit-type mode, so the tag is updated and the
                    ' draft is loaded directly. Storage is refreshed only after the load, so the
                    ' retrieved values are the ones kept.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrSCR_ID & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                                & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                                & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                                & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                                & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrSCR_ID & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                         & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                         & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrACC_RHTS & "&MID=" & StrMNU_ID _
                         & "&SCR=" & StrSCR_ID & "&MPT=" & StrMNU_PTH _
                         & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' Throw with no operand rethrows the caught exception with its stack trace intact. The
            ' same pattern is used in every method below.
            Throw
        End Try
    End Function
#End Region
#Region "Regarding Standard Codes Requirements : FnGetIt()"
    ''' <summary>
    ''' Runs a "get it" shortcut typed by the user. The text is upper-cased and resolved by
    ''' objUIFunctions.FnGetItCommon for the current screen id, user and job role. A Nothing result
    ''' means nothing was resolved, so focus just returns to the input box.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrTxtFieldId As String
            Dim ColnFrGetIt As Collection
            StrTxtFieldId = Request.Form("txtGetIt").ToUpper
            ''// TO get Query String values for comparing the url Qoery string variable those values
            ''// are aviable or not
            ColnFrGetIt = New Collection
            ColnFrGetIt = objUIFunctions.FnGetItCommon(StrTxtFieldId, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ColnFrGetIt) Then
                Me.SetFocus("txtGetIt")
            Else
                '.....Get It execution is first time i.e.
                'set up the previous page information for next my account, next screen information
                Session("BtnTriggered") = "btnGetIt"
                ' Navigation happens only when the returned collection's HasValues entry equals
                ' -1.
                If ColnFrGetIt("HasValues") = -1 Then
                    ''// the following two lines of code will set the page return values
                    Dim StrTemp As String
                    ' The current hidden value is saved here and restored at the end. The target
                    ' screen's "menu|screen|path|rights" string is used only while the redirect or
                    ' script is prepared.
                    StrTemp = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ColnFrGetIt("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColnFrGetIt("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColnFrGetIt("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColnFrGetIt("AccessRights")
                    ' Session "<target screen id>CALLED" is built as acronym, type, mode and key
                    ' fields joined by StrSeperator. "<id>PrntTlBarAXN" keeps the mode on its own.
                    Session.Item(ColnFrGetIt("ScreenId") & "CALLED") = ColnFrGetIt("ScrAcronym") + StrSeperator
                    Session.Item(ColnFrGetIt("ScreenId") & "CALLED") += ColnFrGetIt("ScrType") + StrSeperator
                    Session.Item(ColnFrGetIt("ScreenId") & "CALLED") += ColnFrGetIt("Mode") + StrSeperator
                    Session.Item(ColnFrGetIt("ScreenId") & "CALLED") += ColnFrGetIt("KeyFields")
                    Session.Item(ColnFrGetIt("ScreenId") & "PrntTlBarAXN") = ColnFrGetIt("Mode")
                    ' When SplitLength is above 1, screen types EV and N are opened in a new
                    ' window through a startup script, and any other type redirects. The type is
                    ' compared case-insensitively through UCase. Only EV also sets
                    ' Session("evScrType").
                    If ColnFrGetIt("SplitLength") > 1 Then
                        Select Case UCase(ColnFrGetIt("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ColnFrGetIt("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", ColnFrGetIt("PageType"))
                            Case Else
                                Response.Redirect(ColnFrGetIt("PageType"), False)
                        End Select
                    Else
                        Response.Redirect(ColnFrGetIt("PageType"), False)
                    End If
                    ' Because the redirects above use False, execution reaches this line, and the
                    ' page's own hidden value is restored for the response.
                    HdnPageQryStrVal.Value = StrTemp
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//This Function for change the value in to the Column and Entity Column Collections
#Region "Change the Value in to the Column and its corresponding Entity Column Collections"
    ''' <summary>
    ''' Sets the INNERTEXT of every ColnEntVar entry whose NAME equals ItemName, not only the first
    ''' one. A VB Collection cannot replace an item under an existing key, so the old item is
    ''' removed and a new one added under the same key. With Append set, the new text follows the
    ''' old one: for example "AB" plus "C" gives "ABC". A name that matches nothing leaves
    ''' everything unchanged.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim intCnt As Integer
            Dim LenIntCnt As Integer
            Dim StrTmp As Object
            LenIntCnt = UBound(ColnEntVar)
            For intCnt = 0 To LenIntCnt
                If ColnEntVar(intCnt).Item("NAME") = ItemName Then
                    StrTmp = ColnEntVar(intCnt).Item("INNERTEXT")
                    ColnEntVar(intCnt).Remove("INNERTEXT")
                    If Append = True Then
                        ' The + operator is used on an Object and a String here. It concatenates
                        ' when the stored value is a string.
                        ColnEntVar(intCnt).Add(StrTmp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//Return the value from the column and its corresponding Entity Column Collections
#Region "Return The Entity Column Value "
    ''' <summary>
    ''' Returns the INNERTEXT of the first ColnEntVar entry whose NAME equals ItemName. If
    ''' ColnEntVar is Nothing or no entry matches, it returns "". Callers such as FnGHUToolBarAction
    ''' compare the result with "V", so an empty result counts as "not in V mode".
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim intCnt As Integer
            Dim LenIntCnt As Integer
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) = False Then
                LenIntCnt = UBound(ColnEntVar)
                For intCnt = 0 To LenIntCnt
                    If ColnEntVar(intCnt).Item("NAME") = ItemName Then
                        Return ColnEntVar(intCnt).Item("INNERTEXT")
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//This function will check the given messge type exist with in the xml string or not
#Region "Check whether the massage type exist in the xml or not"
    ''' <summary>
    ''' Parses StrXML, which is expected to have ERRMSG as its root element, and reports whether
    ''' ERRMSG has at least one direct child named MsgType. Callers pass upper-cased names such as
    ''' BRExceptions, Process and Validations. When no child is found, the function falls through
    ''' and returns the Boolean default, False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XMLDoc As New System.Xml.XmlDocument
            XMLDoc.LoadXml(StrXML)
            Dim Node As XmlNode = XMLDoc.SelectSingleNode("ERRMSG")
            Dim mySelectedNodes As XmlNodeList
            Dim Cnt As Integer
            mySelectedNodes = Node.SelectNodes(MsgType)
            Cnt = mySelectedNodes.Count
            If Cnt > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//Change the Default messagebox settings
#Region "Change The Default Msgbox Setting"
    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts from ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments. This lets a message define its own button layout. FnShowMsgPage calls it only
    ''' after checking that MSGBOXSET exists.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim Node As XmlElement = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = Node.Item("BTNTYPE").InnerText
            StrDefFocus = Node.Item("DEFFOCUS").InnerText
            StrDefEvent = Node.Item("DEFEVENT").InnerText
            Node = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region
    '****End Of Modification*********
    ''//This Function will show me the page messsages
#Region "Check the string and click the mentioned button"
    ''' <summary>
    ''' Turns StrRtnErrMsg, an ERRMSG XML string, into a client-side FnDispMsg call. Button type,
    ''' default focus and default event come from MSGBOXSET if the message has one. Otherwise they
    ''' are chosen by Action: plain "ok" for most actions, and "yesno" where the user must confirm.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrScript As String
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            Dim XNode As XmlNode = XDoc.SelectSingleNode("ERRMSG")
            Dim StrBtnType As String
            Dim StrDefFocus As String
            Dim StrDefEvent As String
            Dim strJSAddMsg As String
            Dim strJSScrType As String
            If XNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E, a message that contains business rule exceptions gets
                        ' the P038 resource text appended to its MSGVALUE. The user is then asked
                        ' yes or no, with focus on yes and the default event no.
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
                    Case "CN"
                        ' When the CN action runs on a page with a child page, the P039 text is
                        ' passed as FnDispMsg's extra message, and yes is both the focus and the
                        ' default event. Without a child page, strJSAddMsg stays Nothing.
                        If blnHasChildPage = True Then
                            strJSAddMsg = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' For an E action with an empty MSGVALUE, no message is shown, and the page reloads
            ' its data through FnRetriveFromDs.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' JavaScriptStringEncode escapes quotes and control characters, so the XML and the
                ' extra text stay inside their single-quoted JavaScript literals.
                StrScript = "<SCRIPT language='javascript'>" & _
                       "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(strJSAddMsg) & "');"
                ' After a toolbar action whose message contains Process nodes, the script calls
                ' FnAfterTBaction. The screen type is taken from ViewState("ScrType") first, then
                ' "Y" if the page has a child page, else "N". The same value is copied to
                ' HdnScrType.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If Not Me.ViewState("ScrType") = Nothing Then
                        strJSScrType = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        strJSScrType = "Y"
                    Else
                        strJSScrType = "N"
                    End If
                    HdnScrType.Value = Trim(strJSScrType)
                    StrScript = StrScript & "FnAfterTBaction('" & Trim(strJSScrType) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' When the message contains Validations nodes, ToolTxt goes back to the
                    ' toolbar action saved in ViewState("PreTBAction"), and the toolbar is rebuilt
                    ' for the screen type.
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Not Me.ViewState("ScrType") = Nothing Then
                        strJSScrType = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        strJSScrType = "Y"
                    Else
                        strJSScrType = "N"
                    End If
                    HdnScrType.Value = Trim(strJSScrType)
                    StrScript = StrScript & _
                    "objTB.Build('" & Trim(strJSScrType) & "');" & _
                    "objTB.fnChangeTBBtn('" & Trim(strJSScrType) & "');"
                End If
                StrScript = StrScript & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The message is kept in ViewState so it is still available on the next postback.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//This Function will append the value with the previous value
#Region "Append the value in the xml string with the tagname"
    ''' <summary>
    ''' Reads the current MSGVALUE content, whatever TagName is, adds value to it, and writes the
    ''' result as the inner XML of the first TagName element. The only caller passes MSGVALUE, so
    ''' the text is appended: for example "Rule failed." plus "Continue?" gives "Rule
    ''' failed.Continue?". Because InnerXml is assigned, any markup in value is parsed as XML. The
    ''' whole document is returned as a string.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xmlDOM As New XmlDocument
            xmlDOM.LoadXml(XMLStr)
            Dim Nodes As XmlElement = xmlDOM.GetElementsByTagName(TagName).Item(0)
            Nodes.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xmlDOM.InnerXml
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//Function used to find the value for the tagname
#Region "Find the value for the tagname"
    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or ""
    ''' when there is none. An empty result is how FnShowMsgPage detects a message with no text.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try

            Dim xmlDom As New XmlDocument
            xmlDom.LoadXml(Str)
            Dim Nodes As XmlNodeList = xmlDom.GetElementsByTagName(TagName)
            Dim Cnt As Integer
            Cnt = Nodes.Count
            If Cnt > 0 Then
                Return Nodes.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''//This function will return the page hidden values
#Region "get the mentioned Page hidden values"
    ''' <summary>
    ''' Splits Value on "|" and returns the item at a 1-based position. For example,
    ''' "M01|S02|Main&gt;Sub|RW" with 2 gives "S02". With 5, the array has only 4 items, so the
    ''' result is "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrPgQryStrVal() As String = New String(4) {}
            StrPgQryStrVal = Split(Value, "|")
            If StrPgQryStrVal.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrPgQryStrVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
    ''// Following function will return the corresponding unauthorised id for the given screen id with 
    ''// key fields
#Region "Get corresponding Unauthorised id for the given screen id and keyfields"
    ''' <summary>
    ''' Passes the session's UNQID, the screen id and the key fields to
    ''' objUIFunctions.FnGetUnAuthorizedId and returns its result unchanged.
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
