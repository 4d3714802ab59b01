' Runs this page's toolbar: a one-letter action code is turned into an audit entry and then either
' a redirect to the add page or the matching action procedure. Three pieces of state are shared:
' the "evOprtnTag" column holds the current operation, ViewState "PreTBAction" keeps the operation
' that was current before the click, and a session entry keyed by screen id plus "CALLED" carries
' the requested action across the redirect. While the tag is "V", most actions save the page state
' to session and redirect instead of running in place. Otherwise the tag is set to the action and
' its procedure runs. Entity columns and dataset fields are written back to session after the
' Select, on every path except the Cancel paths that exit early.
Imports WELNONOFRW.FRW
Imports System.Web.Services
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

#Region "Toolbar functions"

    ''' <summary>
    ''' Dispatches one toolbar action by its letter: F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E.
    ''' Any other letter matches no case, so only the two session updates at the end run. When
    ''' blnFrmShowMsg is True, every case skips its audit entry but otherwise behaves the same. The
    ''' function never assigns a return value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Taken before any case changes the tag, so Print and Execute can put the earlier
            ' operation back afterwards. Right(…, 1) keeps only the tag's last character. For
            ' example, a tag of "V" stores "V" here.
            Me.ViewState.Item("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field packs the page's query values by position: 1 is the menu id, 2 the
            ' screen id, 3 the menu path and 4 the access right. All four are used to rebuild the
            ' add-page query string. Position 1 is also what each audit call records.
            Dim strMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScreenId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAccessRight As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Every case except View and Print has the same two branches. In view mode ("V") it
            ' stores the action, saves state and redirects. Otherwise it sets the tag and calls
            ' its own procedure. Cancel, Clear, Print and Execute vary this pattern as noted at
            ' each case.
            Select Case Action
                Case "F" 'Draft 
                    If blnFrmShowMsg = False Then
                        ' The audit row carries the session's unique id and user id, the menu id,
                        ' today's date in the application's date format, and a label naming the
                        ' action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A draft requested while only viewing cannot run in place. The page reopens
                    ' as the add page with the new action recorded.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id followed by "CALLED", so each screen keeps its
                        ' own pending action. Session.Add replaces any earlier value under the
                        ' same key.
                        Session.Add(strScreenId & "CALLED", "F")
                        ' The tag changes before the two storage calls, so the state saved to
                        ' session already carries the new action when the add page loads.
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            ' Passing False to Redirect does not end the request. Execution
                            ' continues past the Select, and the storage calls at the end run
                            ' again. Child pages get "&CHILD=YES" appended to the query string.
                            ' For example:
                            ' ?ACR=<right>&MID=<menu>&SCR=<screen>&MPT=<path>&SCRTYP=<type>&CHILD=YES.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and Confirm are the only cases that call FnChangeColValues with a
                        ' third argument of True. All other cases use the two-argument form.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no view-mode redirect branch. It always sets the tag to "V" and reopens
                ' the main page, even when the page is already viewing.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                ' Delete follows the common pattern. From view mode it redirects with "D" pending;
                ' otherwise it runs ProcDeleteAction with the tag set to "D".
                Case "D" 'Delete
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                ' Add follows the common pattern, recording "N" as the pending action when it
                ' redirects.
                Case "N" 'Add 
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                ' Modify follows the common pattern, recording "M" when it redirects and otherwise
                ' running ProcEditAction.
                Case "M" 'Modify
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel is the one case with early exits. In view mode, a non-child page
                ' redirects and leaves at once. A child page never reaches ProcCancelAction. Only
                ' a non-child page not in view mode sets the tag to "Z" and cancels in place.
                Case "Z" 'Cancel
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' A child page in view mode still records "Z", changes the tag and saves
                    ' session here. It then falls through to ProcBtnUp below instead of
                    ' redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If (IsChildPage = False) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                            ' Leaving here skips the storage calls after the Select. That is
                            ' harmless only because the same two calls have just run above. The
                            ' Finally block is empty.
                            Exit Function
                        End If
                    End If

                    ' Reached on every child-page Cancel, whether or not the page was in view
                    ' mode.
                    If IsChildPage = True Then
                        Call ProcBtnUp()
                        ' The flag is set after ProcBtnUp returns. Exit Function then skips the
                        ' closing storage calls, so nothing ProcBtnUp changes is written back to
                        ' session by this function.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                ' Confirm follows the common pattern. Like Draft, it passes True as the third
                ' argument when it runs in place.
                Case "C" 'Confirm
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval follows the common pattern, recording "A" on redirect and otherwise
                ' running ProcApprovalAction.
                Case "A" 'Approval
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                ' Reject follows the common pattern, recording "R" on redirect and otherwise
                ' running ProcRejectAction.
                Case "R" 'Reject
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                ' Clear differs in its in-place branch. It calls ProcClearAction without changing
                ' the tag, so the clear runs under whatever operation was current.
                Case "L" 'Clear
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call ProcClearAction()
                    End If
                ' Print never redirects. It runs under the tag "P" and then restores the tag saved
                ' at the top. For example, a print from tag "M" sets "P", prints, and sets "M"
                ' back. Editing stays in progress.
                Case "P" 'Print
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' The saved ViewState value is passed back as it was stored, so the tag ends
                    ' as it was before the click.
                    FnChangeColValues("evOprtnTag", Me.ViewState.Item("PreTBAction"))
                ' History follows the common pattern, recording "H" on redirect and otherwise
                ' running ProcGetHistoryAction.
                Case "H" 'History
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft follows the common pattern, recording "G" on redirect and otherwise
                ' running ProcGetDraftAction.
                Case "G" 'GetDraft
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                ' Get Unauthorised follows the common pattern. Its audit label is
                ' "GetUnauthorised" and its handler is ProcGetUnauthorised.
                Case "U" 'Get Unauthorised
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute redirects from view mode like the other actions. In place, it restores
                ' the previous tag after running, the same way Print does.
                Case "E" 'Execute
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScreenId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Update Session Object
                        AsgnDsfldsintoSession() 'Update Session Object
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccessRight & "&MID=" & strMId & "&SCR=" & strScreenId & "&MPT=" & strMenuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Only the in-place branch restores the tag. After a redirect, the tag
                        ' stays "E" for the add page to read from session.
                        FnChangeColValues("evOprtnTag", Me.ViewState.Item("PreTBAction"))
                    End If
            End Select
            ' Runs after every case except the early Cancel exits, including cases that have
            ' already redirected, because Redirect was told not to end the request. The session
            ' therefore holds the tag and field values as they stand after the action procedure.
            AsgnEntColintoStorage() 'Update Session Object
            AsgnDsfldsintoSession() 'Update Session Object
        Catch
            Throw
        Finally

        End Try
    End Function


#End Region

End Class
End Namespace
