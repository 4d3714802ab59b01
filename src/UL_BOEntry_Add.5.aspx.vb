' Routes a single-letter toolbar action on this entry page to the matching screen operation,
' keeping an operation tag, session data and the audit trail in step. Each action code first
' writes an audit record unless the caller passes blnFrmShowMsg as True. Then it either hands off
' to the add page or runs the page's own handler. When the stored tag shows view mode, the action
' is stored in session under the screen code, the tag is switched, entity columns and dataset
' fields are saved, and the browser is redirected to the add page with the menu query values.
' Otherwise the tag is switched in place and the matching Proc routine runs, after which the same
' two save steps run again so the next request sees the updated state.
Imports System.Web.UI
Imports TTSelector
Imports OM_FAS
Imports System.Data.OleDb

Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Action is a single-letter code matched against F, V, D, N, M, Z, C, A, R, L, P, H, G, U and
    ''' E. A code outside these matches no case, and only the closing save steps run. Passing
    ''' blnFrmShowMsg as True suppresses the audit insert in every branch but otherwise takes
    ''' exactly the same path.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' The last character of the current tag is kept in ViewState before any branch changes
            ' it, so the Print and Execute branches can put the page back into its prior mode
            ' afterwards. For example, a tag of M is saved here, P replaces it while printing, and
            ' the Print branch then sets it back to M.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            Dim StrMnuId, StrScrCde, StrMnuPath, StrAcr As String
            ' The menu id, screen code, menu path and ACR value are read back from the hidden
            ' field that carries the page's query values, so every redirect below rebuilds the
            ' same query string from them.
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            StrScrCde = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr)

            ' Most cases share one shape: audit first, then a view-mode hand-off by redirect, else
            ' an in-place tag change and handler call. V and P have no view-mode check, and Z
            ' treats child pages differently.
            Select Case Action
                Case "F"
                    ' The audit row records the session's unique id, the user id, the menu id and
                    ' today's date formatted with the application date format, labelled with the
                    ' operation name. It is written before the mode check, so it is logged whether
                    ' the action redirects or runs here.
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Draft")
                    ' When the tag is exactly V, the action is not carried out on this page; it is
                    ' deferred to the add page, which the redirect below opens.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The session key is the screen code followed by CALLED, so each screen
                        ' keeps its own pending action. Session.Add replaces an existing value
                        ' under the same key, so only the latest requested action survives.
                        Session.Add(StrScrCde + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and dataset fields are saved before the redirect so the
                        ' add page can read the current state; the same two saves run once more
                        ' after the Select.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Response.Redirect with False does not end the response, so execution
                        ' continues past this If, out of the Select, and through the closing save
                        ' steps. Child pages append CHILD=YES so the add page is told it was
                        ' opened as a child.
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Draft, like Confirm, passes True as the third argument of
                        ' FnChangeColValues, where the other in-place branches pass False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no redirect path: it always sets the tag to V and reopens the main page
                ' through ProcMainPgOpenAction, which puts the page into the mode the other
                ' branches test for.
                Case "V"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "View")
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Delete")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                ' Add from view mode hands off with N recorded under the screen's CALLED key;
                ' otherwise ProcAddAction runs with the tag already set to N.
                Case "N"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Add")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Modify")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel is the only branch in which a child page never redirects, whatever mode
                ' it is in.
                Case "Z"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Cancel")
                    ' From view mode a non-child page redirects and leaves the function at once,
                    ' skipping the closing saves, which have already run just above.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' A child page, in view mode or not, ends with ProcBtnUp instead of
                    ' ProcCancelAction and exits before the closing saves. Its tag stays as it was
                    ' on entry unless view mode has already switched it to Z.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' The BtnTriggered session value is set to BtnUp only after ProcBtnUp has
                        ' returned.
                        Session.Item("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                Case "C"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Confirm")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Confirm, like Draft, passes True as the third FnChangeColValues argument
                        ' on the in-place path.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Approval")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                Case "R"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Reject")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                ' Outside view mode, Clear calls ProcClearAction without changing the tag, so the
                ' page keeps whatever mode it had on entry.
                Case "L"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Clear")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ProcClearAction()
                    End If
                ' Print never redirects, even from view mode. The tag is set to P only while
                ' ProcPrintAction runs and is then restored from the value saved in ViewState.
                Case "P"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' If the tag was V on entry, it is V again after printing, so a later action
                    ' still takes the view-mode path.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ' History, and the GetDraft and GetUnauthorised branches below, follow the common
                ' shape. They differ only in the audit label, the letter stored under CALLED and
                ' the handler run outside view mode.
                Case "H"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "History")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "GetDraft")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                ' Execute restores the prior tag after ProcExecuteAction, as Print does, but only
                ' on the in-place path; from view mode the tag stays E through the redirect.
                Case "E"
                    If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Date.Now.Date, Global_asax.DateFormat), "Execute")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrCde + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrCde + "&MPT=" + StrMnuPath + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    End If
            End Select
            ' These saves run after every branch except the two Cancel exits, including after a
            ' redirect, because Redirect with False lets the method continue. They persist
            ' whatever tag and data changes the handler made.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Throw without an operand rethrows the caught exception with its stack trace intact,
            ' so the caller receives every failure from this method unchanged.
            Throw
        End Try
    End Function
End Class
End Namespace
