' Handles the toolbar, quick-jump and message-box work of a page that stores its state in the
' entity array ColnEntVar, the pipe-delimited hidden field HdnPageQryStrVal
' (menu|screen|path|rights), Session and ViewState. For the G, H and U toolbar actions, a page in
' view mode ("V") records the action in Session and redirects to the add page, and a page in any
' other mode runs the action in place. The Get It box resolves typed text to another screen and
' opens or redirects to it. Message display parses the XML in StrRtnErrMsg, chooses button
' settings, and queues a client-side FnDispMsg call. Small helpers read and write ColnEntVar
' entries, XML tag values and positions in the hidden field.
Imports System.Web.UI
Imports TTSelector
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

    'UI Related Declarations

#Region "BottomFrameAction"
    ''' <summary>
    ''' Branches on the trimmed ToolTxt value, not on Action, which is not read. Each branch writes
    ''' an audit row unless blnFrmShowMsg is True, then follows one of two paths depending on the
    ''' current evOprtnTag.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMnuId, StrScrId, StrMPT, StrAcr As String

            ' The hidden field holds menu id, screen id, menu path and access rights in positions
            ' 1 to 4, and these feed the redirect query string.
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            If ToolTxt.Value.Trim() = "G" Then
                'Save Audit Trial
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft") ' 12-mar-2015
                End If


                'If G unat evOprtnTag will be “V” not “G”.If G  then change evOprtnTag to G)
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' In view mode the action is not run here. The "<ScrId>CALLED" session key
                    ' records which action was asked for, and the entity and data-set values are
                    ' pushed to storage and Session so they survive the redirect to the add page.
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False as endResponse lets the current request finish instead of
                        ' aborting the thread. CHILD=YES is added only when this page is a child
                        ' page, so the target keeps that context.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the tag changes first, then the draft is loaded on this
                    ' page, then storage and Session are refreshed from the result.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If


            ElseIf ToolTxt.Value.Trim() = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History") ' 12-mar-2015
                End If


                ' Uses the same view-mode split as the G branch, here for history with tag "H".
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If


            ElseIf ToolTxt.Value.Trim() = "U" Then
                'Save Audit Trial
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised") ' 12-mar-2015
                End If

                'If U unat evOprtnTag will be “V” not “U”.If U  then change evOprtnTag to U)
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Uses the same view-mode split as the G branch, here for unauthorised records
                    ' with tag "U".
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            End If

        Catch Ex As Exception
            ' A bare Throw rethrows the original exception with its stack trace intact. The same
            ' pattern appears in each method below.
            Throw
        End Try
    End Function

#End Region

    Private Function FnGetIt()
        Try
            Dim ReceivedTxt As String
            Dim ScrDtls As New Collection

            ' The posted txtGetIt text is upper-cased before the lookup. FnGetItCommon returns
            ' Nothing when the text does not resolve, and the box then gets focus again.
            ReceivedTxt = Request.Form("txtGetIt").ToUpper()
            ScrDtls = objUIFunctions.FnGetItCommon(ReceivedTxt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If IsNothing(ScrDtls) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session.Item("BtnTriggered") = "btnGetIt"

            'setting screen detail in hidden variable and based on control action route to differnt screen
            If ScrDtls.Item("HasValues") = -1 Then
                Dim HldPageHdnVal As String
                ' The current hidden value is saved because the field is briefly overwritten with
                ' the target screen's menu|screen|path|rights. It is put back once the script or
                ' redirect is queued.
                HldPageHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ScrDtls.Item("MnuId") + "|"
                HdnPageQryStrVal.Value += ScrDtls.Item("ScreenId") + "|"
                HdnPageQryStrVal.Value += ScrDtls.Item("MenuPath") + "|"
                HdnPageQryStrVal.Value += ScrDtls.Item("AccessRights")

                ' Builds "<ScreenId>CALLED" as acronym, screen type, mode and key fields joined by
                ' StrSeperator. For example, acronym "X", type "N", mode "V" and keys "K" give "X"
                ' + sep + "N" + sep + "V" + sep + "K".
                Session.Item(ScrDtls.Item("ScreenId") & "CALLED") = ScrDtls.Item("ScrAcronym") + StrSeperator
                Session.Item(ScrDtls.Item("ScreenId") & "CALLED") += ScrDtls.Item("ScrType") + StrSeperator
                Session.Item(ScrDtls.Item("ScreenId") & "CALLED") += ScrDtls.Item("Mode") + StrSeperator
                Session.Item(ScrDtls.Item("ScreenId") & "CALLED") += ScrDtls.Item("KeyFields")
                Session.Item(ScrDtls.Item("ScreenId") & "PrntTlBarAXN") = ScrDtls.Item("Mode")
                ' With SplitLength above 1, screen types "EV" and "N" open through a registered
                ' startup script built from PageType, and other types redirect. With SplitLength 1
                ' or less it always redirects.
                If ScrDtls.Item("SplitLength") > 1 Then
                    If UCase(ScrDtls.Item("ScrType")) = "EV" Then
                        Session.Item("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", ScrDtls.Item("PageType"))
                    ElseIf UCase(ScrDtls.Item("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", ScrDtls.Item("PageType"))
                    Else
                        Response.Redirect(ScrDtls.Item("PageType"), False)
                    End If
                Else
                    Response.Redirect(ScrDtls.Item("PageType"), False)
                End If
                HdnPageQryStrVal.Value = HldPageHdnVal
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each ColnEntVar element is a Collection keyed by "NAME" and "INNERTEXT". A VB Collection
    ''' item cannot be replaced in place, so INNERTEXT is removed and added again under the same
    ''' key. Every entry with a matching name is changed, not only the first. With Append, "AB" plus
    ''' "C" gives "ABC". ColnEntVar must already be set, because UBound is taken without a check.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i, n As Integer
            Dim TmpVar As Object

            n = UBound(ColnEntVar)
            For i = 0 To n
                'finding the items for which inner text has to be changed
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    TmpVar = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(i).Add(TmpVar + ItemValue, "INNERTEXT")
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
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when nothing
    ''' matches or when ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim tmpVar As String
            Dim i, n As Integer
            tmpVar = ""
            'finding the items for which inner text has to be changed
            If Not IsNothing(ColnEntVar) Then
                n = UBound(ColnEntVar)
                For i = 0 To n
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        tmpVar = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
            Return tmpVar
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "Validations & Message Handling"

    ''' <summary>
    ''' Returns True when ERRMSG has at least one child named MsgType. Otherwise execution falls off
    ''' the end of the function and returns the Boolean default, False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New System.Xml.XmlDocument
            Dim RootNode, ChildNode As System.Xml.XmlNode
            Dim Count As Integer
            ' Clearing XmlResolver stops the parser from fetching external DTDs or entities while
            ' loading the string. The other XML loaders here do the same.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            RootNode = XDoc.SelectSingleNode("ERRMSG")
            ' The type nodes are upper case, as the OM writes them, and callers upper-case MsgType. The path
            ' is relative to ERRMSG, so only direct children count. A document without an ERRMSG
            ' root throws.
            Count = RootNode.SelectNodes(MsgType).Count
            If Count > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments. A
    ''' missing element makes Item return Nothing, and reading its InnerText then throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim nodRoot As System.Xml.XmlElement
            nodRoot = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = nodRoot.Item("BTNTYPE").InnerText
            StrDefFocus = nodRoot.Item("DEFFOCUS").InnerText
            StrDefEvent = nodRoot.Item("DEFEVENT").InnerText

            nodRoot = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Picks message-box settings in this order: an explicit MSGBOXSET in the XML comes first, then
    ''' defaults chosen by Action. For Action "E" with an empty MSGVALUE, the page reloads from the
    ''' data set and shows no message. Otherwise a script is registered and StrRtnErrMsg is kept in
    ''' ViewState.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrMsgFnTag, RetScrFocus As String
            Dim MsgXDoc As New System.Xml.XmlDocument
            Dim MsgRoot As System.Xml.XmlNode
            Dim ErrString, ScrType As String
            Dim StrBtnType, StrDefFocus, StrDefEvent As String
            Dim BlnDisp As Boolean


            MsgXDoc.XmlResolver = Nothing
            MsgXDoc.LoadXml(StrRtnErrMsg)
            MsgRoot = MsgXDoc.SelectSingleNode("ERRMSG")
            If MsgRoot.SelectNodes("MSGBOXSET").Count > 0 Then

                FnMsgBoxSettings(MsgXDoc, StrBtnType, StrDefEvent, StrDefFocus)

            Else

                'Please refer to FNRETBTNTYPES in PRO*CBS FUNCTIONS.asp to change the button settings
                Select Case Action
                    ' These actions show a plain OK box. An Action matching no case leaves the
                    ' button strings Nothing, and they concatenate into the script as empty text.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    ' When a BREXCEPTIONS node is present, the resource text P038 is appended to
                    ' MSGVALUE and the box becomes yes/no, with yes as the default event and focus
                    ' on no.
                    Case "C", "A", "E"
                        'Error & Exceptpions Possible only when mouse leaves the cell and onlck/onfurl or onchange event will call so only focus on correct field is imp
                        BlnDisp = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If BlnDisp = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If

                    ' For a page with a child page, resource text P039 becomes the last FnDispMsg
                    ' argument and the box asks yes/no. Without a child page it is a plain OK box.
                    Case "CN"

                        'During Close Error Will come in both(+a) &Blank we check blank first (+a) error is any thing other then blank constant also we check based on the before save action taken by the user
                        If blnHasChildPage Then
                            ErrString = objTdll.FNReadResource("P039", strlang, "MSG")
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

            ' FnGetTagValue returns "" both for an empty MSGVALUE and for a missing one, so either
            ' case takes the reload path.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else

                ' JavaScriptStringEncode escapes quotes and control characters so that the XML and
                ' the resource text can sit inside single-quoted JavaScript literals.
                StrMsgFnTag = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & HttpUtility.JavaScriptStringEncode(ErrString) & "');"
                ' When a PROCESS node exists after a toolbar action, FnAfterTBaction is given a
                ' screen type. The type is the ViewState value if one is set, otherwise "Y" when a
                ' child page exists, otherwise "N".
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If
                    HdnScrType.Value = Trim(ScrType)
                    StrMsgFnTag = StrMsgFnTag & "FnAfterTBaction('" & Trim(ScrType) & "');"

                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' On validation messages, ToolTxt is rolled back to the toolbar action saved
                    ' before this one, and the toolbar is rebuilt for the same screen type.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If

                    HdnScrType.Value = Trim(ScrType)
                    StrMsgFnTag = StrMsgFnTag & "objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
                End If
                StrMsgFnTag = StrMsgFnTag & "</" & "SCRIPT>"

                RegisterStartupScript("ErrorMsg", StrMsgFnTag)
                ' Keeping the message in ViewState makes it available on the next postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg

            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the first element named TagName anywhere in the document and sets its InnerXml to the
    ''' current MSGVALUE content followed by value. For example, "Err" plus " more" gives "Err
    ''' more". Markup in value is parsed as XML, and the whole document is returned as a string. It
    ''' throws if no such element exists.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            Dim iNodeList As System.Xml.XmlNodeList
            Dim iNode As System.Xml.XmlElement
            Dim oNode As System.Xml.XmlElement

            Xdoc.XmlResolver = Nothing
            Xdoc.LoadXml(XMLStr)
            iNodeList = Xdoc.GetElementsByTagName(TagName)

            iNode = iNodeList.Item(0)
            iNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value

            Return Xdoc.InnerXml
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' GetElementsByTagName searches the whole document at any depth, so the first match in
    ''' document order is used, wherever it sits.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            Dim iNodeList As System.Xml.XmlNodeList
            Dim iNode As System.Xml.XmlElement
            Dim oNode As System.Xml.XmlElement

            Xdoc.XmlResolver = Nothing
            Xdoc.LoadXml(Str)
            iNodeList = Xdoc.GetElementsByTagName(TagName)

            If iNodeList.Count > 0 Then
                ' InnerXml keeps child markup and escaping, so "A &amp; B" comes back as written,
                ' not as "A & B".
                Return iNodeList(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' The position is 1-based. For "M1|S2|P|R", position 2 gives "S2", and position 5 gives ""
    ''' because it exceeds the four parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim ArrQryStringVal(4) As String
            ArrQryStringVal = Split(Value, "|")

            If ForMenuOrScreenOrPathOrRights <= ArrQryStringVal.Length Then
                Return ArrQryStringVal(ForMenuOrScreenOrPathOrRights - 1)
            End If
            Return ""
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Passes the session's UNQID, the screen id and the key fields to the shared helper and
    ''' returns its result unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
