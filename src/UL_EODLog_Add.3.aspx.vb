' Dispatches a one-letter toolbar action for this page. FnToolbarActions reads four values from
' the hidden query-string field, writes an audit row for the action, and then takes one of two
' paths. If the current operation tag is "V", it records the requested letter in session, saves
' the entry values and redirects to the add page. Otherwise it sets the operation tag and calls
' the matching Proc handler. Unless a branch exits early, the method ends by writing the column
' storage and page fields back to session, so those calls always come after any change to the
' operation tag.
Imports System.Data.SqlClient
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Web.UI.HtmlControls
Imports System.Configuration
Imports WELNONOFRW
Imports TTDateWeb
Imports TTtext.strText
Imports WELNONO.PageHdrFtr

Namespace WELNONO
Partial Class UL_EODLog_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Action"

    ''' <summary>
    ''' Action is one of the toolbar letters handled below. When blnFrmShowMsg is True, the audit
    ''' row is skipped but everything else runs the same way. A letter that matches no case still
    ''' reaches the two storage calls after End Select.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        ' Any exception from the audit, session, redirect or handler calls reaches the caller
        ' through the rethrow in the Catch block.
        Try
            'This function is used to implement the corresponding tool bar action 
            'Toolbar Actions procedures which are not in use, replace accordingly as per the wish of form requirement
            'Purpose    :   Setting the operation mode values to current form
            Dim strModuleId As String
            Dim strChildCalled As String
            Dim strChildProgID As String
            Dim strChildActnTrgr As String

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' The last character of the current tag is saved before any case changes it, and the
            ' Execute branch puts it back afterwards. For example, a tag of "M" stores "M" here;
            ' an empty tag stores an empty string.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden value hold the module id, child screen, child program
            ' id and child action trigger. They are sent on as MID, SCR, MPT and ACR in every
            ' redirect below, and position 1 is also the module id given to each audit row.
            strModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strChildCalled = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strChildProgID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strChildActnTrgr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' The audit labels are: F Draft, V View, D Delete, N Add, M Modify, Z Cancel, C
            ' Confirm, A Approval, R Reject, L Clear, P Print, H History, G GetDraft, U
            ' GetUnauthorised and E Execute. There is no Case Else.
            Select Case Action
                Case "F" 'Draft
                    If blnFrmShowMsg = False Then
                        ' The audit row gets the session's UNQID, the literal "Screen", the user
                        ' id, the module id and today's date formatted with
                        ' Global_asax.DateFormat, with the action label last.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A tag of "V" means view mode. In that mode, Draft, Delete, New, Modify,
                    ' Confirm, Approval, Reject, Clear, GetHistory, GetDraft, GetUnauthorised and
                    ' Execute all hand the action to StrAddPageName instead of running it here.
                    ' Only the letter stored in session differs between them.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the child screen value followed by "CALLED", so a child
                        ' screen of X stores the letter under XCALLED. Session.Add replaces an
                        ' existing item with the same key, so only the latest action is kept.
                        Session.Add(strChildCalled & "CALLED", "F")
                        'After the change in the handling of Tool bars, the "strChildCalled" will be demanded to be set to Draft, for which the below code is being added.

                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Both storage calls run before the redirect, so the new tag and the
                        ' current field values are already in session when the redirect is issued.
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Because False is passed to Redirect, the request is not ended. The
                            ' method carries on past End Select, and the two storage calls there
                            ' run a second time. Child pages add CHILD=YES to the query string.
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as the third
                        ' argument to FnChangeColValues; every other call passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ' The tag is set before the handler is called. Every case except Clear
                        ' keeps this order.
                        Call ProcDraftAction()
                    End If
                ' View has no view-mode redirect branch: it always sets the tag to "V" and calls
                ' ProcMainPgOpenAction directly.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    Call ProcMainPgOpenAction()
                ' Delete follows the same two paths as Draft but passes False when changing the
                ' tag.
                Case "D" 'Delete
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcDeleteAction()
                    End If
                ' New is written to the audit trail as "Add", not "New".
                Case "N"  'New
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcAddAction()
                    End If
                Case "M" 'Modify
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcEditAction()
                    End If
                ' Cancel differs from the other cases. In view mode on a page that is not a child,
                ' it redirects and exits at once, so the trailing storage calls are skipped. In
                ' view mode on a child page, it falls through to the child check below.
                Case "Z" 'Cancel
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)

                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()

                        ' No CHILD=YES variant is needed here, because child pages never redirect
                        ' from Cancel.
                        If Not IsChildPage = True Then

                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel calls ProcBtnUp, records "BtnUp" in
                    ' Session("BtnTriggered") and exits. The trailing storage calls do not run,
                    ' and the tag is set only if the view-mode block above already set it.
                    If IsChildPage = True Then
                        Call ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' This path is reached only on a page that is not a child and not in view
                        ' mode; view mode on such a page exited above.
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcCancelAction()
                    End If
                ' Confirm mirrors Draft, including the True flag passed to FnChangeColValues
                ' before ProcConfirmAction.
                Case "C" 'Confirm
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        Call ProcConfirmAction()
                    End If
                Case "A" 'Approval
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcApprovalAction()
                    End If
                Case "R" 'Reject
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcRejectAction()
                    End If
                ' Clear is audited under the label "Clear" and redirects in view mode like the
                ' others.
                Case "L" 'Clear
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        ' Outside view mode, Clear calls its handler without changing evOprtnTag.
                        ' The tag keeps whatever value it had before the click, and the trailing
                        ' calls store that value.
                        Call ProcClearAction()
                    End If
                ' Print only writes the audit row and sets the tag to "P". No handler is called,
                ' and there is no view-mode redirect.
                Case "P" 'Print
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)

                ' GetHistory is written to the audit trail as "History".
                Case "H"  'GetHistory
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcGetHistoryAction()
                    End If
                ' GetDraft uses the same two paths as the other redirecting actions, storing "G"
                ' in session in view mode.
                Case "G"  'GetDraft
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcGetDraftAction()
                    End If
                ' GetUnauthorised is written to the audit trail as "GetUnauthorised". Outside view
                ' mode, its handler is ProcGetUnauthorised.
                Case "U" 'Get UnAuthorised
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        Call ProcGetUnauthorised()
                    End If

                ' Execute is written to the audit trail as "Execute". In view mode it redirects
                ' like the other cases, and the saved previous tag is not restored on that path.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strChildCalled & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)

                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strChildActnTrgr & "&MID=" & strModuleId & "&SCR=" & strChildCalled & "&MPT=" & strChildProgID, False)

                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ' ProcExecuteAction runs while the tag is "E", and the tag is restored
                        ' only after it returns. For example, "M" before the click becomes "E" for
                        ' the call and "M" again afterwards. That restored tag is what the
                        ' trailing storage calls save.
                        Call ProcExecuteAction()

                        'As this page has tb actions only for Execute day end call after each action revert back to the previous action
                        'so that all Actions will be enabled
                        Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                    End If

            End Select

            'Assign the modified values to Session strucuture 
            Call AsgnEntColintoStorage()

            'Page field values Assign to the session proprty
            Call AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its original stack trace, so
            ' the caller sees where the failure started inside the handlers.
            Throw
        End Try

    End Function

#End Region


End Class
End Namespace
