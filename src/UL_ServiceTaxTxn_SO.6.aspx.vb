' Runs the toolbar's Get Draft, History and Get Unauthorised actions and the "Get It" jump box,
' and turns server messages into a client-side dialog. Page context travels in a pipe-delimited
' hidden field (menu, screen, menu path, access rights), read through FnRetPageHdnVal. The current
' operation tag lives in the ColnEntVar array of name/value collections, read by FnRtnColValue and
' written by FnChangeColValues. Messages are XML strings rooted at ERRMSG held in StrRtnErrMsg.
' FnShowMsgPage inspects their child nodes with the tag helpers, chooses buttons and defaults, and
' registers the script that shows them.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports TTDateWeb.TTDateValidation
Imports TTSelector
Imports OM_FAS
Imports FAS.FAS_OMFuncs
Imports FAS.FAS_DALFuncs

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

#Region "Common UI Properties Segment"

#End Region
#Region "Common UI Function Segment"
    ''' <summary>
    ''' Handles toolbar codes G, H and U read from ToolTxt; any other code does nothing. Each branch
    ''' writes an audit row unless blnFrmShowMsg is set, then checks the operation tag. When the tag
    ''' is V, the action is recorded in session under the screen id plus CALLED, state is saved and
    ''' the browser is sent to StrAddPageName. Otherwise the tag is switched and the retrieval runs
    ''' on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
            Dim ACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights)

            If (ToolTxt.Value.Trim = "G") Then
                If Not (blnFrmShowMsg) Then

                    objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", _
                                                           CType(Session("evUsrId"), String), _
                                                              FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), _
                                                              Format(Now.Date, Global_asax.DateFormat), _
                                                         "GetDraft")
                End If
                ' The tag is switched to G before AsgnEntColintoStorage and AsgnDsfldsintoSession
                ' run, so the saved state already carries the new tag.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()

                    ' Redirect with False does not end the response, so the caller's code keeps
                    ' running in this request; CHILD=YES is added only when this page is itself a
                    ' child page.
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                   "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                   StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                  "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                  StrScrType, False)
                    End If

                Else
                    ' The tag changes before ProcGetDraftAction, and the entity and dataset state
                    ' are saved after it, so the saved state reflects what the retrieval loaded.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If
            ElseIf (ToolTxt.Value.Trim = "H") Then
                If Not (blnFrmShowMsg) Then
                    objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", _
                                                           CType(Session("evUsrId"), String), _
                                                              FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), _
                                                              Format(Now.Date, Global_asax.DateFormat), _
                                                         "History")
                End If
                ' Same two paths as the draft branch, recording H in session and in the tag.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                   "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                   StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                  "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                  StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If

            ElseIf (ToolTxt.Value.Trim = "U") Then

                If Not (blnFrmShowMsg) Then
                    objAudTrl.FnCallFrmUIInsertAudit(CType(Session("UNQID"), String), "Screen", _
                                                           CType(Session("evUsrId"), String), _
                                                              FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), _
                                                              Format(Now.Date, Global_asax.DateFormat), _
                                                         "GetUnauthorised")
                End If
                ' Same two paths again, recording U and calling ProcGetUnauthorised when no
                ' redirect is needed.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                   "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                   StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & ACR & "&MID=" & StrMnuId & _
                                                  "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & _
                                                  StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetIt()
        Try
            ' The typed code is upper-cased before lookup, so the user's casing does not matter.
            Dim StrTxtGetIt As String = Request.Form("txtGetIt").ToUpper
            Dim ColVals As New Collection
            ColVals = objUIFunctions.FnGetItCommon(StrTxtGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))
            ' A failed lookup returns Nothing; focus goes back to the box so the user can type
            ' again.
            If IsNothing(ColVals) Then
                SetFocus("txtGetIt")
            Else
                Session("BtnTriggered") = "btnGetIt"
                ' -1 is the numeric value of True in Visual Basic, so this tests a True flag
                ' stored in the collection.
                If (ColVals("HasValues") = -1) Then
                    Dim StringTmpPageVar As String
                    ' The hidden field is rewritten for the target screen in the same order
                    ' FnRetPageHdnVal reads (menu, screen, path, rights). The original value is
                    ' restored afterwards, so this page renders with its own context.
                    StringTmpPageVar = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ColVals("MnuId") + "|"
                    HdnPageQryStrVal.Value += ColVals("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ColVals("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ColVals("AccessRights")
                    ' The target screen's CALLED entry packs acronym, screen type, mode and key
                    ' fields joined by StrSeperator; PrntTlBarAXN keeps the mode alone.
                    Session.Item(ColVals("ScreenId") & "CALLED") = ColVals("ScrAcronym") + StrSeperator
                    Session.Item(ColVals("ScreenId") & "CALLED") += ColVals("ScrType") + StrSeperator
                    Session.Item(ColVals("ScreenId") & "CALLED") += ColVals("Mode") + StrSeperator
                    Session.Item(ColVals("ScreenId") & "CALLED") += ColVals("KeyFields")
                    Session.Item(ColVals("ScreenId") & "PrntTlBarAXN") = ColVals("Mode")
                    ' PageType is registered as startup script that opens a new window only when
                    ' SplitLength exceeds 1 and the screen type is EV or N, compared
                    ' case-insensitively. Every other case redirects to PageType as a URL. EV also
                    ' sets evScrType in session.
                    If ColVals("SplitLength") > 1 Then
                        If UCase(ColVals("ScrType")) = "EV" Then
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", ColVals("PageType"))
                        ElseIf UCase(ColVals("ScrType")) = "N" Then
                            RegisterStartupScript("OpenNewWindow", ColVals("PageType"))
                        Else
                            Response.Redirect(ColVals("PageType"), False)
                        End If
                    Else
                        Response.Redirect(ColVals("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StringTmpPageVar
                End If
            End If
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Updates every ColnEntVar entry whose NAME matches, not just the first. A Visual Basic
    ''' Collection cannot replace an item in place, so INNERTEXT is removed and re-added under the
    ''' same key. With Append the old and new text are joined: "AB" plus "C" gives "ABC". ColnEntVar
    ''' must already be set, since UBound needs an array. An unknown name changes nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim i, s As Integer
            Dim sVal As Object
            s = UBound(ColnEntVar)
            For i = 0 To s
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    sVal = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(sVal + ItemValue, "INNERTEXT")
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
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string when
    ''' nothing matches or ColnEntVar is Nothing, and the toolbar code relies on this to test for V.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim i, s As Integer
            FnRtnColValue = ""
            If IsNothing(ColnEntVar) = False Then
                s = UBound(ColnEntVar)
                For i = 0 To s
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
    ''' XML element names are case-sensitive; the message's type nodes are upper case, so callers
    ''' upper-case the type only (upper-casing the message would break its entities).
    ''' Returns False when the root ERRMSG has no child of that name.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim i As Integer
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrXML)
            Dim XNode As XmlNode
            ' Selecting a bare name from the document node matches only a root element named
            ' ERRMSG. Any other root leaves XNode Nothing, and the resulting exception is rethrown
            ' to the caller.
            XNode = XDoc.SelectSingleNode("ERRMSG")
            i = XNode.SelectNodes(MsgType).Count
            If i > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Copies button type, default focus and default event from ERRMSG/MSGBOXSET into the three
    ''' ByRef arguments. BTNTYPE, DEFFOCUS and DEFEVENT must each be present as children of
    ''' MSGBOXSET.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim xninput As XmlElement
            xninput = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = xninput.Item("BTNTYPE").InnerText
            StrDefFocus = xninput.Item("DEFFOCUS").InnerText
            StrDefEvent = xninput.Item("DEFEVENT").InnerText
            xninput = Nothing
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Builds and registers the dialog script for the message in StrRtnErrMsg, choosing buttons
    ''' from the message or from the action code. After a toolbar action it can also queue client
    ''' calls that update the toolbar. The message as finally shown is kept in ViewState.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Try
            Dim TypeOfOk As String
            Dim TypeOfFocusVal As String
            Dim TypeOfDefaultEvent As String
            Dim StrBtnNav As String
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            Dim XNode As XmlNode
            XNode = XDoc.SelectSingleNode("ERRMSG")
            ' Explicit MSGBOXSET settings in the message take precedence over the per-action
            ' defaults below.
            If XNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, TypeOfOk, TypeOfFocusVal, TypeOfDefaultEvent)
            Else
                Select Case Action
                    ' These codes get a single OK button that is both focused and the default. An
                    ' action not listed anywhere leaves the three strings Nothing, and they
                    ' concatenate as empty text in the script.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        TypeOfOk = "ok"
                        TypeOfFocusVal = "ok"
                        TypeOfDefaultEvent = "ok"
                    Case "C", "A", "E"

                        ' For C, A and E, a BRExceptions node turns the dialog into a yes/no
                        ' question. Resource P038 text is appended to MSGVALUE, focus starts on
                        ' yes, and the default event is no.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            TypeOfOk = "yesno"
                            TypeOfFocusVal = "yes"
                            TypeOfDefaultEvent = "no"
                        Else
                            TypeOfOk = "ok"
                            TypeOfFocusVal = "ok"
                            TypeOfDefaultEvent = "ok"
                        End If
                    Case "CN"
                        ' CN with a child page adds navigation text from resource P039 and
                        ' defaults to yes; without a child page it is a plain OK.
                        If blnHasChildPage Then
                            StrBtnNav = objTdll.FNReadResource("P039", strlang, "MSG")
                            TypeOfOk = "yesno"
                            TypeOfFocusVal = "yes"
                            TypeOfDefaultEvent = "yes"
                        Else
                            TypeOfOk = "ok"
                            TypeOfFocusVal = "ok"
                            TypeOfDefaultEvent = "ok"
                        End If

                End Select
            End If

            ' For E, an empty MSGVALUE means no message is shown. The data is reloaded through
            ' FnRetriveFromDs instead, and no script or ViewState entry is written.
            If (Action = "E") And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
            Else
                ' The message and the navigation text are JavaScript-string encoded because they
                ' sit inside single-quoted literals. The SCRIPT tag stays open until the optional
                ' toolbar calls are appended.
                Dim StrMessageBox As String = "<SCRIPT language='javascript'>FnDispMsg('" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + TypeOfOk + "', 'Alert',true,'" + TypeOfFocusVal + "','" + TypeOfDefaultEvent + "','" & HttpUtility.JavaScriptStringEncode(StrBtnNav) & "');"

                ' After a toolbar action, a Process node makes the client run FnAfterTBaction with
                ' the screen type. That type is ViewState's ScrType if set, else Y when there is a
                ' child page, else N, and it is also stored in HdnScrType. Process is checked
                ' first, so it wins when both nodes exist.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then

                    Dim StrScrType As String
                    If Not (ViewState("ScrType") = Nothing) Then
                        StrScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrMessageBox += "FnAfterTBaction('" + Trim(StrScrType) + "');"

                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' A Validations node restores ToolTxt to the toolbar action saved before this
                    ' one, then rebuilds the client toolbar for the same screen type.
                    ToolTxt.Value = ViewState("PreTBAction")
                    Dim StrScrType As String
                    If Not (ViewState("ScrType") = Nothing) Then
                        StrScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrMessageBox += "objTB.Build('" + Trim(StrScrType) + "');objTB.fnChangeTBBtn('" + Trim(StrScrType) + "');"
                End If

                StrMessageBox += "</SCRIPT>"
                ' Startup scripts are unique per key within a request, so only one ErrorMsg dialog
                ' is emitted. ViewState keeps the final text, including any appended P038 text.
                RegisterStartupScript("ErrorMsg", StrMessageBox)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE content followed by value. With
    ''' TagName MSGVALUE, the only use shown, this appends: "Amount invalid." plus "Continue?"
    ''' becomes "Amount invalid.Continue?". Assigning InnerXml parses the result as markup, and the
    ''' whole document is returned serialized.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(XMLStr)
            Dim XEle As XmlElement
            XEle = XDoc.GetElementsByTagName(TagName).Item(0)
            XEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or an
    ''' empty string when none exists. Entities stay escaped, so an ampersand comes back as
    ''' &amp;amp;.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(Str)
            Dim XELst As XmlNodeList
            XELst = XDoc.GetElementsByTagName(TagName)
            If XELst.Count > 0 Then
                Return XELst(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads one field from the pipe-delimited context string by 1-based position: for
    ''' "M1|S2|P|RW", position 2 gives "S2". A position past the last field returns an empty string
    ''' instead of throwing.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim strval(4) As String
            strval = Split(Value, "|")
            If Not (strval.Length < ForMenuOrScreenOrPathOrRights) Then
                Return strval(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Passes the session's UNQID together with the screen id and key fields to the shared UI
    ''' functions and returns their result unchanged.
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
