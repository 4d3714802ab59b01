' Drives a transaction screen's toolbar actions, Get-It navigation and message pop-ups, all
' working over shared page state. The hidden field HdnPageQryStrVal carries menu id, screen id,
' menu path and access rights joined by "|", which FnRetPageHdnVal splits back apart. ColnEntVar
' holds entity fields as collections keyed NAME and INNERTEXT, read through FnRtnColValue and
' written through FnChangeColValues. A toolbar action checks the "evOprtnTag" entry and then
' either redirects to the add page or runs the action in place. Message display parses the ERRMSG
' XML in StrRtnErrMsg, chooses buttons and focus, and registers a startup script that calls
' FnDispMsg.
Imports WELNONOFRW.FRW.XMLRQST
Imports WELNONOFRW.FRW
Imports System.Xml
Imports WELNONO.clsFASDAL
Imports FASLib
Imports WELNONO
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page

#Region " Variables"
#End Region

#Region " Controls"
#End Region

    ''Recommended to handle all the UI ToolBar Actions here.
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMnuId As String
            Dim StrScrId As String
            Dim StrMnuPath As String
            Dim StrAcr As String
            ' The hidden value is read by position: 1 is menu id, 2 is screen id, 3 is menu path
            ' and 4 is access rights, the same order FnGetIt writes it in.
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value(), 4)
            ' Only "G", "H" and "U" are handled; any other toolbar value leaves this method
            ' without doing anything.
            Select Case ToolTxt.Value.Trim()
                ''Get Draft
                Case "G"
                    ' No audit row is written when blnFrmShowMsg is True; the audit date is
                    ' formatted with Global_asax.DateFormat.
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    ' When the operation tag is "V", the action is not run here: the letter is
                    ' stored in Session under the screen id plus "CALLED", the tag is updated,
                    ' state is stored, and the browser is sent to the add page; otherwise the
                    ' draft is fetched on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "G")
                        ' The tag is changed before the storage calls, so ColnEntVar already holds
                        ' the new letter when they run.
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' "&CHILD=YES" is added only for a child page; passing False to
                            ' Redirect lets the request finish normally instead of ending it with
                            ' a thread abort.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "G")
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                    ''From History
                Case "H"
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    'Audit ends here
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Same redirect-or-run pattern as Get Draft, with the letter "H" and the
                        ' history procedure.
                        Session.Add(StrScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                    ''From UnAuth
                Case "U"
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    'Audit ends here

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Same pattern again for unauthorised records, with the letter "U".
                        Session.Add(StrScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnGetIt()     'This Function is called on Getit Button Click
        'Capture the value stored in text box.
        Try
            Dim StrItValue As String
            Dim StrPathQuery As String
            Dim CDataDic As Collection
            ' The typed value is upper-cased before lookup; if the form has no txtGetIt field,
            ' ToUpper on Nothing throws and the Catch rethrows it.
            StrItValue = Request.Form("txtGetIt").ToUpper
            CDataDic = New Collection

            CDataDic = objUIFunctions.FnGetItCommon(StrItValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            'Make a call to the DA 
            'Check if the scretory does return any value
            If IsNothing(CDataDic) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the numeric value of True in VB, so this branch runs only when the lookup
            ' reports a match.
            If CDataDic("HasValues") = -1 Then
                ' The page's own hidden value is saved here and restored at the end, because the
                ' four target-screen fields are written into the hidden field only for the
                ' navigation that follows.
                StrPathQuery = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = CDataDic("MnuId") + "|"
                HdnPageQryStrVal.Value += CDataDic("ScreenId") + "|"
                HdnPageQryStrVal.Value += CDataDic("MenuPath") + "|"
                HdnPageQryStrVal.Value += CDataDic("AccessRights")
                ' The target screen's "CALLED" session entry gets acronym, screen type, mode and
                ' key fields joined by StrSeperator; this is richer than the single letter the
                ' toolbar path stores under the same kind of key.
                Session.Item(CDataDic("ScreenId") & "CALLED") = CDataDic("ScrAcronym") + StrSeperator
                Session.Item(CDataDic("ScreenId") & "CALLED") += CDataDic("ScrType") + StrSeperator
                Session.Item(CDataDic("ScreenId") & "CALLED") += CDataDic("Mode") + StrSeperator
                Session.Item(CDataDic("ScreenId") & "CALLED") += CDataDic("KeyFields")
                Session.Item(CDataDic("ScreenId") & "PrntTlBarAXN") = CDataDic("Mode")
                'Implementation of Window.Open starts here
                If CDataDic("SplitLength") > 1 Then
                    Select Case UCase(CDataDic("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", CDataDic("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", CDataDic("PageType"))
                        Case Else
                            Response.Redirect(CDataDic("PageType"), False)
                    End Select
                Else
                    Response.Redirect(CDataDic("PageType"), False)
                End If
                'Implementation of Window.Open ends here
                'PageType is just a VbPage or an aspx page
                HdnPageQryStrVal.Value = StrPathQuery
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Every entry whose NAME matches is updated, not only the first. A Collection item cannot be
    ''' replaced, so INNERTEXT is removed and added back under the same key. With Append, an
    ''' INNERTEXT of "AB" and an ItemValue of "C" become "ABC". There is no Nothing check on
    ''' ColnEntVar here, so UBound raises if it is unset.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim StrTemp As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    StrTemp = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(StrTemp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when ColnEntVar is Nothing or when no NAME matches; the search stops at the first
    ''' match.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                Dim i As Integer
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If 'ColnEntVar has the fields that are disabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Looks only at direct children of the ERRMSG root. The XPath match is case-sensitive, so
    ''' callers pass upper-case type names. If there is no ERRMSG root, NodeRoot is Nothing and the
    ''' count call throws. When no node is found, the function returns its default of False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim ErrDoc As New XmlDocument
            Dim NodeRoot As XmlNode
            Dim count As Integer
            ErrDoc.XmlResolver = Nothing
            ErrDoc.LoadXml(StrXML)
            NodeRoot = ErrDoc.SelectSingleNode("ERRMSG")
            count = NodeRoot.SelectNodes(MsgType).Count
            If count > 0 Then FnIsMsgTypeExist = True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        'This function will take effect when the message box settings 
        'tag exists. This function will set values for the parameters 
        'binded for showing the message by refering to the DOM Object 
        'passed. The values for the params would be got from the 
        'Settings Node within the DOMobject

        Try
            ' The settings come from the BTNTYPE, DEFFOCUS and DEFEVENT children of
            ' ERRMSG/MSGBOXSET; a missing child makes Item return Nothing, and reading InnerText
            ' then throws.
            Dim SettingsNode As XmlElement
            SettingsNode = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = SettingsNode.Item("BTNTYPE").InnerText
            StrDefFocus = SettingsNode.Item("DEFFOCUS").InnerText
            StrDefEvent = SettingsNode.Item("DEFEVENT").InnerText
            SettingsNode = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        'Pick the Display message if called from MIS this will also be used, contact MIS when it is so change
        Try
            Dim DispString As String, StrBtnType As String, StrDefEvent As String, StrDefFocus As String, StrTBParam As String
            Dim xmlDoc As New XmlDocument
            Dim xmlDocRoot As XmlNode
            xmlDoc.XmlResolver = Nothing
            ' StrRtnErrMsg must be XML with an ERRMSG root, or LoadXml and the node lookups below
            ' throw.
            xmlDoc.LoadXml(StrRtnErrMsg)
            xmlDocRoot = xmlDoc.SelectSingleNode("ERRMSG")
            ' A MSGBOXSET node in the message takes precedence over the per-action defaults in the
            ' Select below.
            If xmlDocRoot.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xmlDoc, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action
                    ' These actions always get a plain OK box with OK as the default event and
                    ' focus.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E"
                        ' The type nodes are upper case, as the OM writes them. A
                        ' BRExceptions entry turns the message into a yes/no prompt with resource
                        ' P038 appended, default event yes and focus on no.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                    ' With a child page, "CN" asks yes or no and passes resource P039 as the
                    ' toolbar parameter. Actions missing from every Case leave the button
                    ' variables as Nothing, which concatenate as empty text in the script.
                    Case "CN" 'Used in FT Screen
                        If blnHasChildPage Then
                            StrTBParam = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' An "E" action with no MSGVALUE text shows no pop-up and reloads the data through
            ' FnRetriveFromDs.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else

                ' The message XML and the toolbar parameter are JavaScript-encoded so their quotes
                ' cannot end the single-quoted script literals.
                DispString = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & HttpUtility.JavaScriptStringEncode(StrTBParam) & "');"
                ' After a toolbar action that returned a "PROCESS" message, the client runs
                ' FnAfterTBaction. The screen type is taken from ViewState if set; otherwise it is
                ' "Y" with a child page and "N" without.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    Dim scrTypeValue As String
                    If Me.ViewState("ScrType") <> Nothing Then
                        scrTypeValue = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        scrTypeValue = "Y"
                    Else
                        scrTypeValue = "N"
                    End If

                    HdnScrType.Value = Trim(scrTypeValue)
                    DispString = DispString & "FnAfterTBaction('" & Trim(scrTypeValue) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    Dim scrTypeValue As String
                    If Me.ViewState("ScrType") <> Nothing Then
                        scrTypeValue = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        scrTypeValue = "Y"
                    Else
                        scrTypeValue = "N"
                    End If
                    HdnScrType.Value = Trim(scrTypeValue)
                    DispString = DispString & "objTB.Build('" & Trim(scrTypeValue) & "');objTB.fnChangeTBBtn('" & Trim(scrTypeValue) & "');"
                End If
                DispString = DispString & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", DispString)

                ' The final message text, including any appended resource, is kept in ViewState
                ' for later postbacks.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)

            ' The first element named TagName anywhere in the document is used; if there is none,
            ' RequestSet is Nothing and the next line throws.
            Dim RequestSet As XmlElement = XDoc.GetElementsByTagName(TagName).Item(0)
            ' The new content is always the current MSGVALUE text plus value, whatever TagName is.
            ' For example, "Limit exceeded." followed by the resource text. Because it is set
            ' through InnerXml, a value containing "<" or a bare "&" raises an XmlException.
            RequestSet.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value 'removed CDATA text to resolve the system alerts windows issue

            Return XDoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)

            Dim TagNameColl As XmlNodeList
            TagNameColl = XDoc.GetElementsByTagName(TagName)
            If TagNameColl.Count > 0 Then
                ' Returns the inner markup of the first matching element at any depth, or "" when
                ' the tag is absent.
                Return TagNameColl.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        'To get the Id of the screen type
        Try
            ' The four-slot array is replaced by whatever Split returns, so the number of parts
            ' depends only on how many "|" the value contains.
            Dim AryGenParam(4) As String
            AryGenParam = Split(Value, "|")
            ' The index is 1-based. For "M01|S22|Main|RW", 2 gives "S22" and 5 gives "", since
            ' only four parts exist. An index of 0 passes this check and then fails on element -1.
            If AryGenParam.Length >= ForMenuOrScreenOrPathOrRights Then
                Return AryGenParam(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the array produced by objUIFunctions.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        ' The session's UNQID is passed together with the screen id and key fields; any exception
        ' is rethrown unchanged.
        Try
            '----- this function is used to get the unauthorized-id
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
