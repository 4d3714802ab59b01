' Dispatches each one-letter toolbar action of the task entity entry page to its handler, after
' writing an audit record for it. Every action except Print and Clear first sets the "evOprtnTag"
' column to the action letter, before any redirect or handler call. When the page is in view mode
' (tag "V"), most actions do not run in place: they store the chosen letter in Session under the
' screen id plus "CALLED", save the entity columns and dataset fields, and redirect to
' StrAddPageName with the query string rebuilt from the hidden field. In any other mode the
' matching Proc handler runs on the current page.
#Region "Imports..."

Imports System
Imports System.Data.SqlClient
Imports TTSelector
Imports TTDateWeb.TTDateFunctions
Imports TTText.TextFunctions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Security.Cryptography
Imports OM_FAS
Imports WELNONO
Imports System.Web
Imports WELNONOFRW.FRW
Imports DAL_FAS

#End Region

Namespace WELNONO
Partial Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

#Region "ToolBar..."

#Region "Dedicated Function"


    ''' <summary>
    ''' Action is the one-letter code of the pressed button. blnFrmShowMsg = True means the call
    ''' repeats an action, so no audit row is written for it. Letters matching no Case write no
    ''' audit and change no tag; they only reach the final save of entity columns and dataset
    ''' fields.
    ''' </summary>
    Private Function FnToolbarActions(Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            If Not blnFrmShowMsg And (Right(FnRtnColValue("evOprtnTag"), 1) = Action) Then
            End If

            ' Only the last character of the current tag is kept; for tag "M" this stores "M". The
            ' Execute branch reads this value back to restore the mode it ran from.
            Me.ViewState.Item("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden query value holds, in order, the module id, screen id, menu path and ACR. The
            ' redirects rebuild the query string from positions 1 to 4, so this order must match
            ' how HdnPageQryStrVal is filled.
            Dim strModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' The screen id is also used below in the session key "<screen id>CALLED", so the
            ' redirected page can tell which action sent it there.
            Dim strEvScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAcrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Each Case follows the same order: write an audit row, then either redirect (from
            ' view mode) or set the tag and call the handler. The tag is set before the handler,
            ' so handlers that read "evOprtnTag" see the new mode.
            Select Case Action

                ' Draft.
                Case "F" 'Draft

                    ' The audit row holds the session's unique id, the user id, the module id,
                    ' today's date in the site date format and a fixed label for the action.
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' In view mode the Draft request is passed on to the add page instead of being
                    ' handled here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add replaces any value already under this key, so only the
                        ' latest requested action is kept for the screen.
                        Session.Add(strEvScrId + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Entity columns and dataset fields are saved before the redirect so the
                        ' add page can rebuild the record from storage and session.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages add CHILD=YES so the target page opens in child mode too.
                        ' Redirect is called with endResponse False, so this method keeps running
                        ' and the saves after the Select run again.
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        ' Draft and Confirm pass True as the third argument of FnChangeColValues,
                        ' unlike the other actions.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View always runs in place, even when the page is already in view mode.
                Case "V" 'View

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' The tag is set to "V", which makes later toolbar actions take the redirect
                    ' path.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                ' Delete.
                Case "D" 'Delete
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' From view mode the delete request is carried to the add page through the
                    ' session key and the query string.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                ' Add.
                Case "N" 'Add
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    ' For example, pressing Add while viewing stores "N" under the CALLED key,
                    ' sets the tag to "N" and redirects; pressing it again on the add page (tag
                    ' "N") calls ProcAddAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If


                ' Edit; the audit label is "Modify".
                Case "M" 'Edit
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If


                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel behaves differently for child pages.
                Case "Z" 'Cancel
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' In view mode the letter and data are always saved, but only a page that is
                    ' not a child redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            ' Here the redirect never carries CHILD=YES, since child pages do not
                            ' reach this line.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                            ' Leaving here skips the final save of entity columns and dataset
                            ' fields, which were already saved above.
                            Exit Function
                        End If
                    End If

                    ' On a child page Cancel never calls ProcCancelAction; it calls ProcBtnUp
                    ' instead and does not change the tag on this path. This also holds in view
                    ' mode, after the save above.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' The session flag records that the button-up handler was triggered. The
                        ' function then exits before the final save.
                        Session.Item("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If

                ' Confirm.
                Case "C" 'Confirm
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        ' Confirm passes True as the third argument, as Draft does.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approve; the audit label is "Approval".
                Case "A" 'Approve
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                ' Reject.
                Case "R" 'Reject
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                ' Clear.
                Case "L" 'Clear
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' Outside view mode Clear keeps the current tag, so the form stays in the
                        ' mode it was in.
                        ProcClearAction()
                    End If


                ' Print only writes the audit row and sets the tag. It runs no handler and does
                ' not redirect, even from view mode.
                Case "P" 'Print
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    FnChangeColValues("evOprtnTag", Action)

                ' History.
                Case "H" 'History
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If


                ' GetDraft.
                Case "G" 'GetDraft
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If


                ' GetUnauthorised.
                Case "U" 'GetUnauthorised
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute.
                Case "E" 'Execute
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strEvScrId + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrId & "&MID=" & strModuleId & "&SCR=" & strEvScrId & "&MPT=" & strMnuPath, False)
                        End If

                    Else
                        ' The tag is "E" only while ProcExecuteAction runs.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' The tag is then set back to the saved last character. For example, tag
                        ' "M" becomes "E" for the execution and returns to "M", so executing does
                        ' not leave the page's mode changed.
                        FnChangeColValues("evOprtnTag", Me.ViewState.Item("PreTBAction"))
                    End If


            End Select

            ' These saves run after every branch that does not exit early, including the
            ' redirecting ones, so storage and session hold the state after the action.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            Throw
        End Try


    End Function

#End Region

#End Region

End Class
End Namespace
