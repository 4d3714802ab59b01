' Dispatches a toolbar button press, given as a single action letter, to the matching handler
' routine and writes an audit entry for the press. The current operation tag, read with
' FnRtnColValue and written with FnChangeColValues, decides the path. When the tag is "V", the
' press is handed off: the letter is recorded in session, the page state is saved, and the browser
' is redirected to StrAddPageName with this screen's query values. Otherwise the tag is updated
' and a Proc...Action routine runs on this page. The query values come from the hidden field
' HdnPageQryStrVal, and AsgnEntColintoStorage and AsgnDsfldsintoSession save the state again after
' the dispatch, so the next request sees the new tag.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports TTHeader
Imports TTConverter
Imports TTTextBox
Imports System.Data.SqlTypes
Imports System.Net.Mail


Namespace WELNONO

Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page


#Region "Added for Toolbar"

    ''' <summary>
    ''' Action is one of F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E. Any other letter matches no
    ''' case and only re-saves the page state at the end. When blnFrmShowMsg is True, no audit row
    ''' is written for the press, but the dispatch is otherwise the same.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim ValidateResult As Boolean = Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action
            ' Only the last character of the tag as it stood before this press is kept, in
            ' ViewState so it survives the postback. The Execute branch reads it back to restore
            ' the tag once its handler is done.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden query-string value give the module id, screen id,
            ' menu path and ACR value. Every redirect below passes them on unchanged as MID, SCR,
            ' MPT and ACR, so the add page receives the same screen context.
            Dim strModuleID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            'Select/Case each standard button (action)
            Select Case Action
                ' Each case follows the same pattern: an optional audit row, then either the
                ' view-mode hand-off or a local handler. Draft ("F") and Confirm ("C") are the
                ' only cases that pass True as the third argument of FnChangeColValues.
                Case "F"
                    If Not blnFrmShowMsg Then
                        ' The audit row records the session's unique id, the user id, the module
                        ' id and today's date formatted with Global_asax.DateFormat. The last
                        ' argument names the button, here "Draft".
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' In view mode the action does not run on this page. The tag is set, the page
                    ' state is saved to session, and the add page is opened. The action letter is
                    ' stored under the screen id plus "CALLED", so the add page can see
                    ' which button was pressed.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add overwrites any earlier value under the same key, so only the
                        ' most recent button letter for this screen id is kept.
                        Session.Add(strScrId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Response.Redirect does not end the response, so
                            ' execution comes back here, leaves the Select and runs the state
                            ' saving at the end of the function. The child-page variant differs
                            ' only by adding CHILD=YES to the query.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' The tag is updated before ProcDraftAction runs, so anything that reads
                        ' it during the handler already sees "F".
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' View has no hand-off branch. The tag is set to "V" and ProcMainPgOpenAction
                    ' runs on this page, whatever the previous tag was.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete and every case below it except Print repeat the Draft hand-off, each
                    ' storing its own letter under the screen key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Outside view mode the tag becomes "D" first, then ProcDeleteAction runs
                        ' on this page.
                        ProcDeleteAction()
                    End If
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Add follows the same order: the tag is set to "N" and then ProcAddAction
                        ' runs.
                        ProcAddAction()
                    End If
                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Modify sets the tag to "M" before ProcEditAction runs.
                        ProcEditAction()
                    End If
                ' Cancel differs from the other cases. In view mode, a non-child page redirects
                ' and leaves the function at once, skipping the final state saving. A child page
                ' falls through to the block below after its tag and state have been stored.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                            ' Exit Function is required here because the redirect does not end the
                            ' response; without it, execution would continue into ProcCancelAction
                            ' on this page.
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel never reaches ProcCancelAction. ProcBtnUp runs
                    ' instead, whether or not the page was in view mode, and the function returns
                    ' before the final AsgnEntColintoStorage and AsgnDsfldsintoSession calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        ' BtnTriggered is set to "BtnUp" in session after ProcBtnUp runs, so later
                        ' requests can see which button routine ran.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If
                    ' Only a non-child page outside view mode reaches this point. It sets the tag
                    ' to "Z" and then calls ProcCancelAction.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcCancelAction()
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' Like Draft, Confirm passes True as the third argument before
                        ' ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Approval sets the tag to "A" and then runs ProcApprovalAction.
                        ProcApprovalAction()
                    End If
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Reject sets the tag to "R" and then runs ProcRejectAction.
                        ProcRejectAction()
                    End If
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' Clear outside view mode calls ProcClearAction without changing the tag,
                        ' so the tag keeps whatever value it had before the press.
                        ProcClearAction()
                    End If

                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' Print only writes its audit row and sets the tag to "P". No handler runs and
                    ' there is no view-mode redirect, so the final state saving stores the new
                    ' tag.
                    FnChangeColValues("evOprtnTag", Action, False)
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' History sets the tag to "H" and then runs ProcGetHistoryAction.
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' GetDraft sets the tag to "G" and then runs ProcGetDraftAction.
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' GetUnauthorised sets the tag to "U" and then runs ProcGetUnauthorised.
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strModuleID & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' Outside view mode, Execute is the only case that changes the tag back
                        ' after its handler. The tag is "E" only while ProcExecuteAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' The tag saved in ViewState("PreTBAction") at the start is written back.
                        ' For example, a tag of "M" before the press is "E" during execution and
                        ' "M" again afterwards. Only the last character was saved, so a longer tag
                        ' comes back as that single letter.
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    End If
            End Select

            ' This runs for every case that does not exit early; only the two Exit Function paths
            ' in Cancel skip it. It also runs after the view-mode redirects, so the state saved
            ' before each redirect is saved again with the same tag.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Throw with no argument rethrows the exception with its original stack trace. Nothing
            ' is logged or recovered here, so the caller receives every failure from the audit
            ' call, the handlers or the state saving.
            Throw
        End Try
    End Function


#End Region

End Class

End Namespace
