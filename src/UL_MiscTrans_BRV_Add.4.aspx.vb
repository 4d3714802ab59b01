' Turns a one-letter toolbar action into work on this page: it either hands the action over to the
' add page through a redirect or runs the matching Proc handler in place. FnToolbarActions first
' saves the last character of the current evOprtnTag value in ViewState and reads four values from
' the hidden query-string field, then writes an audit row unless the caller asks it not to. When
' the page is still in view mode ("V"), the action letter is parked in Session under the screen
' id, state is saved and the browser is sent to StrAddPageName. Otherwise evOprtnTag is set to the
' action and the handler runs. Every path that does not exit early ends by saving entity columns
' and dataset fields, so the page state in storage and Session follows the last action.
Imports OM_FAS
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports WELNONO.Global_asax
Imports TTSelector
Imports System.Data.SqlClient


Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page


#Region "Function"

#Region "Function - FnToolbarActions"
    ''' <summary>
    ''' Action is a single letter matched by the Select below, and a letter with no Case still
    ''' reaches the final save steps. blnFrmShowMsg = True suppresses the audit insert in every
    ''' branch, so a caller that has already audited an action can dispatch it again without a
    ''' second audit row.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)


        ' The Try only rethrows, so any failure in a handler, a redirect or a save reaches the
        ' caller unchanged.
        Try

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Right(...,1) keeps only the last character of the tag, so a tag of "V" stores "V".
            ' Print and Execute restore this value after their handler runs, and it is overwritten
            ' at the start of every call, including unknown actions.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)


            ' The four positions of the hidden field become the MID, SCR, MPT and ACR parameters
            ' of every redirect below. StrScrId also forms the Session key "<screen id>CALLED"
            ' that carries the pending action across the redirect.
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Most cases share one pattern: an optional audit row, then a redirect when the
            ' current tag is "V", else set the tag and call the handler. View, Cancel, Clear,
            ' Print and Execute differ from it, and their differences are noted at each case.
            Select Case Action

                Case "F" 'Frezz

                    ' The audit call passes the unique session id, the user id, the first
                    ' hidden-field value (read again here), today's date formatted with DateFormat
                    ' and a label for the action, here "Draft".
                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Draft")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add stores the letter under the screen-specific key, so if
                        ' StrScrId is "S1" the key is "S1CALLED" with value "F". That key lets the
                        ' add page know which action to replay after the redirect.
                        Session.Add(StrScrId & "CALLED", "F")
                        ' The tag is set to the requested action before saving, so the stored
                        ' state already reflects the action when the add page loads.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and then dataset fields are saved to storage and Session
                        ' before leaving. The redirect does not end the request (second argument
                        ' False), so these two calls run again after the Select as well.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages get the extra CHILD=YES parameter, and every other parameter
                        ' is the same in both redirects.
                        If IsChildPage = True Then
                            ' With endResponse False the response is not ended here and the rest
                            ' of the function still runs. For example, with hidden-field values
                            ' M1, S1, P1 and A1 the target is
                            ' StrAddPageName?ACR=A1&MID=M1&SCR=S1&MPT=P1&SCRTYP=<StrScrType>&CHILD=YES.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' Freeze and Confirm are the only cases that pass True as the third
                        ' argument of FnChangeColValues, and every other case passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View never redirects, even when the tag is already "V". It always sets the tag
                ' and reopens the main page through ProcMainPgOpenAction.
                Case "V" 'View

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()


                ' Delete follows the shared pattern, with "D" as the parked letter and
                ' ProcDeleteAction as the handler.
                Case "D" 'Delete

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Delete")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Each case parks its own letter under the same key, so a later action
                        ' overwrites an earlier one that was never consumed.
                        Session.Add(StrScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' The tag changes to "D" before the delete handler runs, so
                        ' ProcDeleteAction sees the delete state when it reads evOprtnTag.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add follows the shared pattern, with "N" parked for the add page when in view
                ' mode and ProcAddAction run otherwise.
                Case "N" 'Add

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Add")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' The tag is updated before the handler, so ProcAddAction reads "N" as the
                        ' current operation.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                ' Modify follows the shared pattern, with letter "M" and handler ProcEditAction.
                Case "M" 'Modify

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Modify")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' The tag is updated before the handler, so ProcEditAction reads "M" as
                        ' the current operation.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Cancel does not follow the shared pattern. A non-child page in view mode
                ' redirects and stops, a child page always moves back up and stops, and only a
                ' non-child page outside view mode runs ProcCancelAction.
                Case "Z" 'Cancel

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Cancel")
                    End If

                    ' For a child page in view mode this block still parks "Z", sets the tag and
                    ' saves state, but skips the redirect and falls through to the child handling
                    ' below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' The condition here is the reverse of the other cases: only a non-child
                        ' page is redirected, and a child page never gets a CHILD=YES redirect for
                        ' Cancel.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                            ' Leaving here skips the final save steps, but the same two saves have
                            ' just run above.
                            Exit Function
                        End If
                    End If
                    ' Every child page takes this exit, whatever its tag was, so ProcCancelAction
                    ' never runs for a child page.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        ' The Session flag records that the up-button path ran. Exiting skips the
                        ' final save steps, so a child page that was not in view mode returns
                        ' without saving state.
                        Exit Function
                    End If
                    ' Reached only by a non-child page whose tag was not "V".
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcCancelAction()

                ' Confirm follows the shared pattern, with letter "C" and handler
                ' ProcConfirmAction.
                Case "C" 'Confirm

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Confirm")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' Like Freeze, Confirm passes True as the third argument when setting the
                        ' tag.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If


                ' Approval follows the shared pattern, with letter "A" and handler
                ' ProcApprovalAction.
                Case "A" 'Approval

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Approval")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If


                ' Reject follows the shared pattern, with letter "R" and handler ProcRejectAction.
                Case "R" 'Reject

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Reject")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If


                ' Clear redirects like the other cases in view mode, but otherwise leaves
                ' evOprtnTag unchanged.
                Case "L" 'Clear

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Clear")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' No FnChangeColValues call comes first, so ProcClearAction runs with
                        ' whatever tag was current. The final save steps then store that unchanged
                        ' tag.
                        ProcClearAction()
                    End If

                ' Print never redirects. It switches the tag to "P" only while the print handler
                ' runs, even when the page is in view mode.
                Case "P" 'Print

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Print")
                    End If

                    ' The tag is set before the handler so ProcPrintAction sees "P" while it runs.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' Restoring the saved last character puts the page back in its earlier mode.
                    ' For example, a page at "M" prints as "P" and then returns to "M" before the
                    ' final save.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History follows the shared pattern, with letter "H" and handler
                ' ProcGetHistoryAction.
                Case "H" 'History

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If


                ' Get Draft follows the shared pattern, with letter "G" and handler
                ' ProcGetDraftAction.
                Case "G" 'Get Draft

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetDraft")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                ' Get Unauthorised follows the shared pattern, with letter "U" and handler
                ' ProcGetUnauthorised.
                Case "U" 'Get Unauthorise

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetUnauthorised")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' Execute follows the shared pattern in view mode. Outside view mode it behaves
                ' like Print and restores the earlier tag after its handler.
                Case "E" 'Execute

                    If blnFrmShowMsg = False Then
                        'Create Audit Trial if the function is active.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Execute")
                    End If

                    'Change as on 20/07/2013
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                        'End of Change as on 20/07/2013
                    Else
                        ' The tag is "E" only while ProcExecuteAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Restoring the saved character means an execute leaves the page in its
                        ' earlier mode, so the final save stores that mode and not "E".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select

            ' These final saves run for every path that does not exit early, including after the
            ' non-ending redirects and after unknown actions. Their order matches the order used
            ' in each case: entity columns first, then dataset fields.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' A bare Throw rethrows the caught exception with its original stack trace.
            Throw

        End Try
    End Function
#End Region

#End Region 'End of Compulsory Function defination


End Class
End Namespace
