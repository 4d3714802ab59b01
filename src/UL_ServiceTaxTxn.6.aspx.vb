' Handles one page's toolbar requests, its "Getit" jump to other screens, and its display of
' server messages. The toolbar and Getit code read the pipe-separated hidden field
' HdnPageQryStrVal (MenuId|ScreenId|MenuPath|AccessRights) through FnRetPageHdnVal. They record
' what they did in session keys built as screen id & "CALLED". The entity entries in ColnEntVar
' are read and written only through FnRtnColValue and FnChangeColValues, keyed by each entry's
' NAME. FnShowMsgPage parses the XML in StrRtnErrMsg, which has the root ERRMSG. It picks a button
' set from a MSGBOXSET node or from the action code, then registers a FnDispMsg startup script.
Imports System.Xml
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports TTDataAccess
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region

#Region "Toolbar Functions"

    'Executes Toolbar Click Action retrived from javascript function(can be called wherever necessary)
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            ' Each part comes from its 1-based position in the hidden field. For "M1|S2|P|RW",
            ' PageScrId is "S2" and PageAcr is "RW". If ToolTxt holds anything other than G, H or
            ' U, no branch runs and the function returns Nothing.
            Dim PageMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim PageScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim PageMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim PageAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' In the G branch, a current evOprtnTag of "V" saves state and redirects to
            ' StrAddPageName. The query string carries ACR, MID, SCR, MPT and SCRTYP, plus
            ' CHILD=YES on child pages. Any other tag fetches the draft in place on this page.
            If ToolTxt.Value.Trim = "G" Then
                ' When blnFrmShowMsg is True no audit row is written. The audit date is formatted
                ' with Global_asax.DateFormat.
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The session key PageScrId & "CALLED" keeps which toolbar action caused the
                    ' redirect.
                    Session.Add(PageScrId & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage and AsgnDsfldsintoSession
                    ' run, so those calls see "G" rather than "V".
                    Call FnChangeColValues("evOprtnTag", "G")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Redirect is passed False, so the response is not ended here. Exit
                        ' Function is what stops any further code in this call.
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType, False)
                    End If
                    Exit Function
                Else
                    Call FnChangeColValues("evOprtnTag", "G")
                    ' On the in-place path, ProcGetDraftAction runs after the tag change and
                    ' before the storage and session calls.
                    Call ProcGetDraftAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    Exit Function
                End If
            End If

            ' Same flow as G, with the audit label "History" and ProcGetHistoryAction for the
            ' in-place path.
            If ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(PageScrId & "CALLED", "H")
                    Call FnChangeColValues("evOprtnTag", "H")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType, False)
                    End If
                    Exit Function
                Else
                    Call FnChangeColValues("evOprtnTag", "H")
                    Call ProcGetHistoryAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    Exit Function
                End If
            End If

            ' Same flow as G, with the audit label "GetUnauthorised" and ProcGetUnauthorised for
            ' the in-place path.
            If ToolTxt.Value.Trim = "U" Then

                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(PageScrId & "CALLED", "U")
                    Call FnChangeColValues("evOprtnTag", "U")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + PageAcr + "&MID=" + PageMnuId + "&SCR=" + PageScrId + "&MPT=" + PageMnuPath + "&SCRTYP=" + StrScrType, False)
                    End If

                    Exit Function

                Else
                    Call FnChangeColValues("evOprtnTag", "U")
                    Call ProcGetUnauthorised()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    Exit Function
                End If
            End If

        Catch
            ' Rethrows the exception unchanged, keeping its stack trace. Every method here uses
            ' the same Try/Catch/Throw pattern.
            Throw
        End Try
    End Function
#End Region

#Region "Toolbar Functions"
    ''''Executes when the user enters a value in the Getit Textbox and press Go button 
    Private Function FnGetIt()
        Try
            Dim GetItVal As String
            ' The posted Getit text is uppercased before the lookup.
            GetItVal = Request.Form("txtGetIt").ToUpper()

            Dim GetObj As Collection
            GetObj = New Collection
            ' FnGetItCommon resolves the entered value against the current screen id, user and job
            ' role. A result of Nothing means no match: focus returns to the box and nothing else
            ' changes.
            GetObj = objUIFunctions.FnGetItCommon(GetItVal, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(GetObj) Then
                Call SetFocus("txtGetIt")
                Exit Function
            End If

            ' BtnTriggered is set whenever a result comes back, even if HasValues is not -1.
            Session("BtnTriggered") = "btnGetIt"


            Dim strCurrPageQryStr As String

            ' -1 is the numeric value of True in VB, so this tests whether HasValues holds True.
            If GetObj("HasValues") = -1 Then


                ' This page's own query-string value is kept here. The hidden field temporarily
                ' holds the target screen's four parts and is restored afterwards, so it ends with
                ' the same value it started with.
                strCurrPageQryStr = HdnPageQryStrVal.Value

                'Navigate to new Screen
                HdnPageQryStrVal.Value = GetObj("MnuId") + "|"
                HdnPageQryStrVal.Value += GetObj("ScreenId") + "|"
                HdnPageQryStrVal.Value += GetObj("MenuPath") + "|"
                HdnPageQryStrVal.Value += GetObj("AccessRights")
                ' Builds the target's "CALLED" entry as ScrAcronym, ScrType, Mode and KeyFields
                ' joined by StrSeperator. For ScreenId "S2" the key is "S2CALLED". PrntTlBarAXN
                ' holds Mode on its own.
                Session.Item(GetObj("ScreenId") & "CALLED") = GetObj("ScrAcronym") + StrSeperator
                Session.Item(GetObj("ScreenId") & "CALLED") += GetObj("ScrType") + StrSeperator
                Session.Item(GetObj("ScreenId") & "CALLED") += GetObj("Mode") + StrSeperator
                Session.Item(GetObj("ScreenId") & "CALLED") += GetObj("KeyFields")
                Session.Item(GetObj("ScreenId") & "PrntTlBarAXN") = GetObj("Mode")
                ' When SplitLength is above 1, screen types EV and N open a new window through a
                ' startup script built from PageType, and EV also sets evScrType. Other types, and
                ' a SplitLength of 1 or less, redirect in the same window. Redirect uses False, so
                ' the restore below still runs.
                If GetObj("SplitLength") > 1 Then
                    Select Case UCase(GetObj("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", GetObj("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", GetObj("PageType"))
                        Case Else
                            Response.Redirect(GetObj("PageType"), False)
                    End Select

                Else
                    Response.Redirect(GetObj("PageType"), False)

                End If
                HdnPageQryStrVal.Value = strCurrPageQryStr


            End If


        Catch
            Throw
        End Try

    End Function
#End Region

#Region "Functions related to Collection object"
    ''' <summary>
    ''' Walks the whole ColnEntVar array and updates every entry whose NAME equals ItemName, not
    ''' just the first. INNERTEXT is removed and re-added because Collection items cannot be
    ''' assigned in place. With Append, "AB" plus "C" gives "ABC". If no entry matches, nothing
    ''' changes.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim sItem As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    sItem = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(sItem + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when none match
    ''' or when ColnEntVar is Nothing.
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

#End Region


#Region "Show Msg Forms/Page based on Msg Basket"

    'Check whether particular message type node is avialable in xml string
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean

        ' Finds the ERRMSG root and counts its direct children named MsgType. It returns True when
        ' there is at least one, otherwise it keeps the default False. Element names are matched
        ' case-sensitively.
        Dim XDoc As XmlDocument
        Dim ListenNodes As XmlNodeList
        Dim XErrorNode As XmlNode

        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrXML)
            XErrorNode = XDoc.SelectSingleNode("ERRMSG")

            ListenNodes = XErrorNode.SelectNodes(MsgType)

            If ListenNodes.Count > 0 Then
                FnIsMsgTypeExist = True
            End If

        Catch
            Throw
        End Try
    End Function

    'Get MsgBoxSet Details
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Dim XErrorNode As XmlNode
        Dim XMsgSet As XmlElement

        Try

            ' Fills the three ByRef strings from BTNTYPE, DEFFOCUS and DEFEVENT under
            ' ERRMSG/MSGBOXSET.
            XErrorNode = XDoc.SelectSingleNode("ERRMSG") 'Get Root Element
            XMsgSet = XErrorNode.Item("MSGBOXSET")
            StrBtnType = XMsgSet.Item("BTNTYPE").InnerText
            StrDefFocus = XMsgSet.Item("DEFFOCUS").InnerText
            StrDefEvent = XMsgSet.Item("DEFEVENT").InnerText
            XMsgSet = Nothing
        Catch
            Throw
        End Try
    End Function

    'Call Openings of Mulitple forms/Response.Redirect as per Action and StrRtnErrMsg string
    'Action can be any UL,UC,V,D,T,etc..
    'AfterTbAction used to check whether function will be called from FnAftrTbAct or after UI presses Alert OK button
    'Flow
    'If StrRtnErrMsg is empty and Page is in Add,Update,Delete,Cancel condition - Retrieve Page from BL
    'IF StrRtnErrMsg is not empty Then Get fields specified in XMl string
    'If Xml String includes  MessageBox (GoBS) Node then New Page will be opened N seperate form
    '                        RsgWMsg Node(Rejection withvalidation) then New Page will be opened in same form
    '                        RsgWOMsg Node(Rejection without validation) then New Page will be retrtived in that form if cant retrieve EmptyPage will be retrtived
    '                        Validation Node then Errors  will be numbered and appened and then displayed
    '                        Fatal Node then Errors  will be numbered and appened and then displayed
    'Complaints will be handled seperatly
    'for V action fields will be retrived in that form if cant retrieve EmptyPage will be retrtived

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Dim BtnoK As String
        Dim BtncanCel As String, FocusVal As String, ScrTyp As String

        Try
            Dim XDoc As XmlDocument
            Dim XErrorNode As XmlNode
            Dim strScript As String

            XDoc = New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            XErrorNode = XDoc.SelectSingleNode("ERRMSG") 'Get Root Element


            If XErrorNode.SelectNodes("MSGBOXSET").Count > 0 Then
                ' By argument order, BtncanCel gets BTNTYPE, BtnoK gets DEFFOCUS and FocusVal gets
                ' DEFEVENT. These are the button-type, default-button and focus arguments passed
                ' to FnDispMsg below.
                FnMsgBoxSettings(XDoc, BtncanCel, BtnoK, FocusVal)
            Else
                ' Without a MSGBOXSET node, the action code decides the buttons. Codes not listed
                ' leave the three strings Nothing, and they join into the script as empty text.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        'Go Button
                        'Add |Update|Delete|Navigation
                        'Build|GetDraft|Getunauthorised/History =====> Error MsgBox
                        'Navigation Model popup Message form name
                        'AcceptRejct MessageBox
                        BtncanCel = "ok"
                        BtnoK = "ok"
                        FocusVal = "ok"
                    Case "C", "A", "E"      'Save =========> Errors
                        ' XPath names are case sensitive; the message's type nodes are upper case,
                        ' so only the node name is uppercased (uppercasing the XML breaks its entities).
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            ' When BRExceptions is present, the P038 resource text is appended to
                            ' the existing MSGVALUE. A yes/no box is then shown with focus on
                            ' "no".
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))

                            BtncanCel = "yesno"


                            BtnoK = "yes"
                            FocusVal = "no"

                        Else
                            BtncanCel = "ok"
                            BtnoK = "ok"
                            FocusVal = "ok"
                        End If

                    ' For CN on a page with a child page, the P039 resource text goes into ScrTyp.
                    ' It becomes the last FnDispMsg argument, with a yes/no box focused on "yes".
                    Case "CN"
                        If blnHasChildPage = True Then
                            ScrTyp = objTdll.FNReadResource("P039", strlang, "MSG")
                            BtncanCel = "yesno"
                            BtnoK = "yes"
                            FocusVal = "yes"

                        Else
                            BtncanCel = "ok"
                            BtnoK = "ok"
                            FocusVal = "ok"
                        End If


                End Select
            End If

            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then 'if an error message is raised is Checker and Cecker retrives back record ,this check is reqired tobe made to avoid popup message in checker
                FnRetriveFromDs()

            Else

                ' The message and ScrTyp are JavaScript-string-encoded because they sit inside
                ' single-quoted literals. ScrTyp is read at this point, so the reassignments below
                ' affect only the appended calls.
                strScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & BtncanCel & "', 'Alert',true,'" & BtnoK & "','" & FocusVal & "','" & HttpUtility.JavaScriptStringEncode(ScrTyp) & "');"


                'Get draft and history handling
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then

                    ' When a Process node follows a toolbar action, ScrTyp comes from ViewState
                    ' "ScrType". Otherwise it is "Y" with a child page and "N" without one. The
                    ' value is kept in HdnScrType and passed to FnAfterTBaction.
                    If Me.ViewState("ScrType") <> Nothing Then
                        ScrTyp = Me.ViewState("ScrType")

                    Else
                        If blnHasChildPage = True Then
                            ScrTyp = "Y"
                        Else
                            ScrTyp = "N"
                        End If
                    End If

                    HdnScrType.Value = Trim(ScrTyp)

                    strScript = strScript + "FnAfterTBaction('" + Trim(ScrTyp) + "');"
                Else

                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                        ' On validation errors, ToolTxt is reset to the action stored in ViewState
                        ' "PreTBAction". The client toolbar is then rebuilt for the same Y/N
                        ' screen type.
                        ToolTxt.Value = Me.ViewState("PreTBAction")

                        If Me.ViewState("ScrType") <> Nothing Then
                            ScrTyp = Me.ViewState("ScrType")

                        Else
                            If blnHasChildPage = True Then
                                ScrTyp = "Y"
                            Else
                                ScrTyp = "N"
                            End If
                        End If

                        HdnScrType.Value = Trim(ScrTyp)

                        strScript = strScript + "objTB.Build('" + Trim(ScrTyp) + "');objTB.fnChangeTBBtn('" + Trim(ScrTyp) + "');"

                    End If
                End If
                '''''-------------------------------------------
                strScript = strScript + "</SCRIPT>"

                ' The script is registered under the key "ErrorMsg", and the message is kept in
                ' ViewState for later postbacks.
                RegisterStartupScript("ErrorMsg", strScript)
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
                'Build, Add, Update, Delete

            End If

        Catch
            Throw
        End Try


    End Function

    ''' <summary>
    ''' Sets the inner XML of the first TagName element to the current MSGVALUE content followed by
    ''' value, and returns the whole document. For example, "Rule failed." plus " Continue?" gives
    ''' "Rule failed. Continue?". Value is set as InnerXml, so it is parsed as markup.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String

        Dim xmlDoc As New XmlDocument
        Dim elem As XmlElement

        Try

            xmlDoc.LoadXml(XMLStr)

            elem = xmlDoc.GetElementsByTagName(TagName).Item(0)
            elem.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value

            Return xmlDoc.InnerXml

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Searches the whole document, not only the root's children. It returns the inner XML of the
    ''' first element with that name, or "" when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String

        Dim xmlDocParam As xmlDocument
        Dim nl As XmlNodeList

        xmlDocParam = New xmlDocument
        Try

            xmlDocParam.LoadXml(Str)
            nl = xmlDocParam.GetElementsByTagName(TagName)
            If nl.Count > 0 Then
                Return (nl(0).InnerXml)
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Functions related to Page Hidden fields"
    'Returns the part at the given position (1-based) of a | separated value: MenuId|ScreenId|MenuPath|AccessRights
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim arVal(4) As String
            ' Split's result replaces the five-slot array. For "M1|S2|P|RW", position 5 returns ""
            ' because the length is 4. A value without pipes has one part, so position 1 returns
            ' the whole string.
            arVal = Split(Value, "|")
            If arVal.Length < ForMenuOrScreenOrPathOrRights Then
                Return ""
            Else
                Return arVal(ForMenuOrScreenOrPathOrRights - 1)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Private Function (s)"

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' Passes the session UNQID, screen id and key fields through and returns the result
            ' unchanged, as an untyped Object.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
