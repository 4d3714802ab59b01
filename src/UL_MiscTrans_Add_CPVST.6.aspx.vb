' Code-behind helpers for a transaction screen: they run the draft (G), history (H) and
' unauthorised (U) toolbar actions, jump to another screen through the GetIt box, and show
' messages that the server returns as an ERRMSG XML string. State is shared through page fields:
' HdnPageQryStrVal holds four "|"-separated context fields, ColnEntVar holds the entity values as
' NAME/INNERTEXT collections, ToolTxt carries the chosen toolbar letter, and StrRtnErrMsg carries
' the message XML. Session keys built as screen id plus "CALLED" pass the chosen mode to the next
' page. The entity values and dataset fields are saved to storage before any redirect, so that
' page can rebuild its state.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Web.UI
Imports WELNONOFRW.FRW.TTCommon
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTTransaction
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.WELNONO_CommonUIFunctions
Imports WELNONOFRW.FRW.TTWorkFlow

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page
#Region "Variables"
    ''' <summary>
    ''' Acts on the letter in ToolTxt (G, H or U; any other letter does nothing). Each branch writes
    ''' an audit row unless the call comes from message display. If the operation tag is "V", it
    ''' records the letter in Session, saves state and redirects to StrAddPageName. Otherwise it
    ''' changes the tag and runs the matching action on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenuId As String
            ' Fields are read by 1-based position: with "M1|S9|P|RW", StrAcr is "M1", StrScrId is
            ' "S9", StrModuleAcr is "P" and StrMenuId is "RW".
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrModuleAcr As String
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrModuleAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                If blnFrmShowMsg = False Then
                    ' The audit row names the screen by field 1 and stamps today's date in
                    ' Global_asax.DateFormat.
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session.Item("UNQID")), "Screen", CStr(Session.Item("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' From view mode the action is not run here: the tag and the Session flag are set,
                ' state is stored, and the add page is loaded, which can read StrScrId & "CALLED"
                ' to learn the mode.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Session.Add overwrites any earlier flag for this screen.
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' ACR gets field 4 and MID gets field 1. Passing False to Redirect does
                        ' not end the response, so the page lifecycle still finishes after this
                        ' call.
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "G") 'Changing Operation Tag For Action Button
                    ' The tag is changed before the action runs and storage is written after it,
                    ' so the saved state holds both the new tag and what the action changed.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session.Item("UNQID")), "Screen", CStr(Session.Item("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Same view-mode path as G, with the history letter.
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H") 'Changing Operation Tag For Action Button

                    ' Runs history in place, in the same order as the draft branch.
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session.Item("UNQID")), "Screen", CStr(Session.Item("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' Same view-mode path as G, with the unauthorised letter.
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" & StrMenuId & "&MID=" & StrAcr & "&SCR=" & StrScrId & "&MPT=" & StrModuleAcr & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U") 'Changing Operation Tag For Action Button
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
    ''' Looks up the upper-cased GetIt text for the current screen, user and job role. A Nothing
    ''' result puts focus back in the box. A hit sends the user to the target screen, either in a
    ''' new window or by redirect.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim ReqText As String = Request.Form("txtGetIt").ToUpper
            Dim CollGetIt As Collection
            CollGetIt = New Collection
            CollGetIt = objUIFunctions.FnGetItCommon(ReqText, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If IsNothing(CollGetIt) Then
                SetFocus("txtGetIt")
            Else
                Session.Item("BtnTriggered") = "btnGetIt"
                ' -1 is the integer value of Visual Basic True, so this matches a True flag.
                If CollGetIt("HasValues") = -1 Then
                    Dim StrPrvQryStrVal As String = HdnPageQryStrVal.Value
                    ' For the moment, the hidden field is rebuilt for the target screen as
                    ' menu|screen|path|rights.
                    HdnPageQryStrVal.Value = CollGetIt("MnuId") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("ScreenId") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("MenuPath") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("AccessRights")
                    ' The target's CALLED entry becomes acronym, type, mode and key fields, joined
                    ' by StrSeperator.
                    Session.Item(CollGetIt("ScreenId") & "CALLED") = CollGetIt("ScrAcronym") + StrSeperator
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("ScrType") + StrSeperator
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("Mode") + StrSeperator
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("KeyFields")
                    Session.Item(CollGetIt("ScreenId") & "PrntTlBarAXN") = CollGetIt("Mode")
                    ' A split length above 1 opens EV and N screen types in a new window through a
                    ' startup script; any other case redirects.
                    If CollGetIt("SplitLength") > 1 Then
                        If UCase(CollGetIt("ScrType")) = "EV" Then
                            Session.Item("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                        ElseIf UCase(CollGetIt("ScrType")) = "N" Then
                            RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                        Else
                            Response.Redirect(CollGetIt("PageType"), False)
                        End If
                    Else
                        Response.Redirect(CollGetIt("PageType"), False)
                    End If
                    ' The previous value is restored so this page keeps its own context after the
                    ' jump.
                    HdnPageQryStrVal.Value = StrPrvQryStrVal
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Collection items cannot be replaced, so INNERTEXT is removed and added again under the same
    ''' key. With Append, "AB" plus "C" gives "ABC". Every entry whose NAME matches is changed, and
    ''' none change if none match. ColnEntVar must be set, because UBound is called on it.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i As Integer
            Dim StrInitialvalue As Object
            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    StrInitialvalue = ColnEntVar(i)("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(StrInitialvalue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next i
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
            Dim StrInitialvalue As String = ""
            If Not IsNothing(ColnEntVar) Then
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        StrInitialvalue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next i
            End If
            Return StrInitialvalue
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' True when the ERRMSG root has at least one child named MsgType. The type nodes are
    ''' upper case, as the OM writes them, and callers upper-case MsgType. A missing ERRMSG root throws. When the count is zero,
    ''' the function returns False by default.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim xmlDoc As xmlDocument
        Dim objNode As xmlNode
        Dim RowCntr As Integer

        Try
            xmlDoc = New xmlDocument
            xmlDoc.LoadXml(StrXML)
            objNode = xmlDoc.SelectSingleNode("ERRMSG")
            ' The XPath is a bare child name, so only direct children of ERRMSG are counted, and
            ' case must match exactly.
            RowCntr = objNode.SelectNodes(MsgType).Count()
            If RowCntr > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the button type, default focus and default event from ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. The element indexer returns the first child of that name, and a missing child
    ''' makes InnerText throw.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim XElm As XmlElement
        Try
            XElm = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XElm("BTNTYPE").InnerText
            StrDefFocus = XElm("DEFFOCUS").InnerText
            StrDefEvent = XElm("DEFEVENT").InnerText
            XElm = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Settings given in MSGBOXSET take priority over the defaults for each action code. After
    ''' that, the XML is either turned into a FnDispMsg call in the browser or, for an edit with no
    ''' message text, replaced by FnRetriveFromDs.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrMsgBox As String
        Dim StrBtnStyl As String
        Dim StrExeFun As String
        Dim StrBtnType As String
        Dim StrDefFocus As String
        Dim StrDefEvent As String
        Dim StrPH As String

        Try
            Dim xmlDoc As xmlDocument
            Dim xmlNde As xmlNode
            xmlDoc = New xmlDocument
            xmlDoc.LoadXml(StrRtnErrMsg)
            xmlNde = xmlDoc.SelectSingleNode("ERRMSG")

            If xmlNde.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xmlDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    ' F, V and D set nothing, so the three settings stay Nothing and are joined
                    ' into the script as empty text.
                    Case "F", "V", "D"
                    Case "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        Dim _IsBRExceptionExist As Boolean
                        ' When business-rule exceptions come back, the P038 resource text is added
                        ' to the message and a yes/no box is shown with focus on yes and no as the
                        ' default event.
                        _IsBRExceptionExist = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If _IsBRExceptionExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTDLL.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    Case "CN"
                        ' With a child page, the P039 text is passed as the last FnDispMsg
                        ' argument, next to a yes/no prompt.
                        If blnHasChildPage Then
                            StrPH = objTDLL.FNReadResource("P039", strlang, "MSG")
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

            ' And does not short-circuit, so MSGVALUE is parsed for every action, not only E.
            If Action = "E" And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then
                FnRetriveFromDs()
            Else
                ' The message and the placeholder are JavaScript-encoded so that quotes and line
                ' breaks cannot end the quoted string.
                StrMsgBox = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(StrPH) & "');"

                Dim strTB As String
                ' After a toolbar action that returned a PROCESS node, the toolbar type comes from
                ' ViewState "ScrType". Without it, the type is Y when there is a child page and N
                ' when there is not. The type is kept in HdnScrType and passed to FnAfterTBaction.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If Not Me.ViewState.Item("ScrType") = Nothing Then
                        strTB = Me.ViewState.Item("ScrType")
                    Else
                        If blnHasChildPage Then
                            strTB = "Y"
                        Else
                            strTB = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(strTB)
                    StrMsgBox += "FnAfterTBaction('" & Trim(strTB) & "');"
                Else
                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        ' On validation errors the toolbar letter goes back to the action saved in
                        ' PreTBAction, and the browser toolbar is rebuilt for the same type.
                        ToolTxt.Value = Me.ViewState.Item("PreTBAction")
                        If Not Me.ViewState.Item("ScrType") = Nothing Then
                            strTB = Me.ViewState.Item("ScrType")
                        Else
                            If blnHasChildPage Then
                                strTB = "Y"
                            Else
                                strTB = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(strTB)
                        StrMsgBox += "objTB.Build('" & Trim(strTB) & "');objTB.fnChangeTBBtn('" & Trim(strTB) & "');"
                    End If

                End If

                StrMsgBox += "</SCRIPT>"
                ' The key "ErrorMsg" lets only one such script be registered per request.
                RegisterStartupScript("ErrorMsg", StrMsgBox)

                ' The shown XML is kept in ViewState so the next postback can read it.
                Me.ViewState.Item("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Whatever TagName is, the prefix is always the first MSGVALUE's content: MSGVALUE "Saved."
    ''' and value " Continue?" give "Saved. Continue?". The text is set as InnerXml, so markup in
    ''' value is parsed, and a missing tag makes the assignment throw.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim xmlOUTPUTDoc As New xmlDocument
        Dim xmlElmNode As XmlElement
        Try
            xmlOUTPUTDoc.LoadXml(XMLStr)
            xmlElmNode = xmlOUTPUTDoc.GetElementsByTagName(TagName).Item(0)
            xmlElmNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return xmlOUTPUTDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' GetElementsByTagName searches the whole document, so the first match at any depth is used.
    ''' Its InnerXml keeps any child markup.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim xmlDoc As New xmlDocument
        Try
            xmlDoc.LoadXml(Str)
            Dim xmlNdeLst As XmlNodeList
            xmlNdeLst = xmlDoc.GetElementsByTagName(TagName)
            If xmlNdeLst.Count > 0 Then
                Return xmlNdeLst(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Position starts at 1. The array that Split returns replaces the declared one, so its length
    ''' is the bound: "M|S|P" with position 4 gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim strTmp(4) As String
            strTmp = Split(Value, "|")
            If strTmp.Length >= ForMenuOrScreenOrPathOrRights Then
                Return strTmp(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the session's UNQID with the screen id and key fields, and returns the result
    ''' unchanged.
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
