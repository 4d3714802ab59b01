' Dispatches a one-letter toolbar action code for this page to the matching processing routine,
' with an audit entry and a possible redirect around it. The last character of the current
' operation tag is kept in ViewState so that Print and Execute can put it back after they run.
' Four values split from the hidden query-string field are used to rebuild the redirect URL. For
' most codes, when the operation tag is currently "V", the action is not processed here: the code
' is recorded in Session, state is stored and the browser is sent to StrAddPageName. Otherwise the
' tag is changed and a Proc routine does the work, and the two storage calls run again after the
' Select unless Cancel exits first.
Imports System.Data.SqlClient
Imports TTUserControl
Imports WELNONOFRW.FRW
Imports TTDateUserControl
Imports TTTextUserControl
Imports TTSelectorUserControl
Imports TTDatagridUserControl
Imports WELNONO.UL_MiscTrans_BRV_AddSO_Aspx_vb
Imports AjaxControlToolkit
Imports WELNONO.FA_SettlementDate_Aspx_vb
Imports System.Web.HttpContext
Imports DAL_FAS


Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page
#Region "Code Added for TotalAuthorization"
    ''' -------------------------------------------------------------------------------------------
    ''' <summary>
    ''' This Function can be used to call a Particular Business Operation
    ''' </summary>
    ''' <param name="Action"></param>
    ''' <param name="blnFrmShowMsg">This Parameter has to be included if this Function is used in more than one location</param>
    ''' <remarks>This Function Redirects the Control to a Particular mode so only one parameter has to be
    ''' passed to this function</remarks>
    ''' -------------------------------------------------------------------------------------------
    Private Function FnToolbarActions(ByVal Action As String, _
                    Optional ByVal blnFrmShowMsg As Boolean = False)
        ' The matching Catch only rethrows, so an exception from an audit, redirect or Proc call
        ' reaches the caller unchanged. A tag already changed by FnChangeColValues earlier in the
        ' same call is left as it is.
        Try
            If blnFrmShowMsg = False And Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            'Following line is meant to Know the previous action perfomed on Save/UnSaved data
            Me.ViewState("PreTBAction") = Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1)

            ' These are the four positional parts of HdnPageQryStrVal. Part 1 becomes MID, part 2
            ' SCR, part 3 MPT and part 4 ACR in every redirect below. For example, parts "P1",
            ' "S1", "Y", "U1" build StrAddPageName & "?ACR=U1&MID=P1&SCR=S1&MPT=Y&SCRTYP=" &
            ' StrScrType.
            Dim StrPageName, StrScrName, StrMPTDFlag, StrAccessURL As String
            StrPageName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            ' StrScrName also prefixes the Session key that records which action was requested
            ' before a redirect, for example "S1CALLED".
            StrScrName = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            StrMPTDFlag = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            StrAccessURL = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            ' A code that matches no Case writes no audit entry and calls no Proc routine; only
            ' the two storage calls after the Select run.
            Select Case Action
                Case "F" 'Draft
                    ' blnFrmShowMsg = True suppresses the audit entry, so a repeated call for the
                    ' same action does not log it twice. The same test guards the audit call in
                    ' every branch.
                    If blnFrmShowMsg = False Then
                        ' The audit call receives the session's UNQID and evUsrId, page-name part
                        ' 1, today's date formatted with Global_asax.DateFormat, and an action
                        ' label. Only the label differs between branches.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Draft")
                    End If
                    ' In view mode the action is deferred to the add page instead of running here.
                    ' The tag is switched to the requested code, the code is recorded in Session
                    ' and state is stored before the redirect.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' HttpSessionState.Add replaces an existing value under the same key, so
                        ' only the most recent deferred action is kept per screen.
                        Session.Add(StrScrName & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' These calls come after FnChangeColValues, so the tag change has already
                        ' happened when state is stored for the page receiving the redirect.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages get "&CHILD=YES" appended; the rest of the query string is
                        ' identical for child and non-child pages.
                        If IsChildPage = True Then
                            ' Passing False means Response.Redirect does not end the response.
                            ' Execution continues past End Select, so the storage calls run a
                            ' second time before the method returns.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as the third argument, as Confirm does; most other
                        ' branches pass False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no view-mode check. It always sets the tag to "V" and opens the main
                ' page, which is the state the other branches test for.
                Case "V" 'View/Open
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D" 'Delete
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the same defer-or-run pattern: from view mode it redirects,
                    ' otherwise it sets the tag to "D" and calls ProcDeleteAction here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                Case "N" 'Add
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Add")
                    End If
                    ' For Add, a view-mode request is recorded as "N" and handed to the add page,
                    ' and any other mode runs ProcAddAction directly.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M" 'Modify
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify from view mode redirects with "M" recorded; otherwise ProcEditAction
                    ' handles the change in place.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel departs from the common pattern. In view mode it stores state first. A
                ' non-child page then redirects and exits, skipping the storage calls after the
                ' Select. A child page does not redirect and falls through to the child handling
                ' below.
                Case "Z" 'Cancel
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                            ' Exiting here prevents the second run of the storage calls that the
                            ' other redirect paths get.
                            Exit Function
                        End If
                    End If
                    ' For a child page, Cancel always ends in ProcBtnUp whatever the mode. In view
                    ' mode the tag has already been set to "Z" above; in other modes it is left
                    ' unchanged.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' The "BtnUp" marker is written to Session after ProcBtnUp has run, and
                        ' the method exits before the final storage calls.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode reaches this branch. It sets the
                        ' tag to "Z" and runs ProcCancelAction, and the final storage calls still
                        ' follow.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                Case "C" 'Confirm
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Confirm")
                    End If
                    ' Confirm from view mode is deferred like the others, recording "C" in Session
                    ' before redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Like Draft, Confirm passes True to FnChangeColValues before
                        ' ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A" 'Approval
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Approval")
                    End If
                    ' Approval from view mode records "A" in Session and redirects; otherwise
                    ' ProcApprovalAction runs with the tag set to "A".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                Case "R" 'Reject
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Reject")
                    End If
                    ' Reject from view mode records "R" in Session and redirects; otherwise
                    ' ProcRejectAction runs with the tag set to "R".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                Case "L" 'Clear
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Clear")
                    End If
                    ' Clear is deferred from view mode like the others, recording "L".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, Clear does not call FnChangeColValues, so the tag
                        ' keeps its previous value while ProcClearAction runs.
                        ProcClearAction()
                    End If
                ' Print has no view-mode redirect. It sets the tag to "P" only for the duration of
                ' ProcPrintAction.
                Case "P" 'Print
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' The tag is restored from PreTBAction, which holds only the last character of
                    ' the tag as it was on entry. For example, a tag of "M" before Print is "M"
                    ' again afterwards.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                Case "H" 'History
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "History")
                    End If

                    ' History from view mode records "H" and redirects; otherwise the tag becomes
                    ' "H" and ProcGetHistoryAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                Case "G" 'Get Draft
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "GetDraft")
                    End If
                    ' Get Draft follows the same pattern with "G", ending in ProcGetDraftAction
                    ' when not in view mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                Case "U" 'Get Unauthorised
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Get Unauthorised follows the same pattern with "U", ending in
                    ' ProcGetUnauthorised when not in view mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                Case "E" 'Execute
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date(), Global_asax.DateFormat), "Execute")
                    End If
                    ' Execute is deferred from view mode, recording "E" in Session before
                    ' redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrName & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccessURL & "&MID=" & StrPageName & "&SCR=" & StrScrName & "&MPT=" & StrMPTDFlag & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with Print, the tag is returned to the entry value after
                        ' ProcExecuteAction. Only the run-here branch does this; the view-mode
                        ' branch leaves the tag at "E".
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    End If
            End Select

            ' Every path that reaches End Select runs these two calls, including the redirect
            ' paths, which already ran them once. Only Cancel's two Exit Function paths skip them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' A bare Throw keeps the original stack trace, so callers see where the failure
            ' actually occurred.
            Throw
        End Try

    End Function
#End Region

End Class

End Namespace
