' Code-behind for an ASP.NET page that turns a one-letter toolbar action code into work on the
' page. The current operation tag, read through FnRtnColValue("evOprtnTag"), picks one of two
' paths. When the tag is "V", the requested letter is saved in session, page state is stored, and
' the browser is sent to StrAddPageName with the menu and screen values rebuilt into the query
' string. Otherwise the matching Proc handler runs on this page. Each path writes an audit entry
' first, unless the caller suppresses it, and page state is stored again at the end.
#Region " Imports "

Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Web.Script.Serialization
Imports System.Web.Services
Imports System.Math

Imports DravalioTechnologies.OM.FAS
Imports DravalioTechnologies.OM.PRJ
Imports DravalioTechnologies.OM.VOM

Imports DravalioTechnologies.WorkFlow
Imports DravalioTechnologies.OM
Imports DravalioTechnologies.TTDataAccess
#End Region

Namespace WELNONO

    Partial Class UL_MiscTrans_Add_CRVSO
        Inherits System.Web.UI.Page

#Region " Methods "


#Region " Action related Functions "
        ''' <summary>
        ''' The Function takes the action name as input parameter and routes to that particular Action defined.
        ''' </summary>
        ''' <param name="Action"></param>
        ''' <param name="blnFrmShowMsg"></param>
        ''' <remarks></remarks>
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

            ' FnToolbarActions is declared with no As clause, so it returns Object, and it has no
            ' Return statement, so callers always receive Nothing. Its useful results are side
            ' effects: session entries, ViewState, the operation tag, redirects and the Proc
            ' handler calls.
            Try

                If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                End If
                ' The last character of the current tag is saved before any branch changes it. The
                ' "P" and "E" branches use it to put the tag back after their handler runs. For
                ' example, with tag "V", Print sets the tag to "P", runs ProcPrintAction, and then
                ' sets it back to "V".
                ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
                ' Positions 1 to 4 of the hidden query-string field give the menu id, screen id,
                ' menu part and ACR value. They are read once here and reused in every redirect
                ' URL as MID, SCR, MPT and ACR. Position 1 is read again inside each audit call.
                Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim StrPgId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim StrMnuPrt As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim StrACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

                ' Each Case uses the same pattern. Audit unless blnFrmShowMsg is True, then
                ' redirect when the tag is "V", otherwise run the local handler. A letter that
                ' matches no Case skips all of this and only reaches the two storage calls after
                ' End Select.
                Select Case Action
                    Case "F"
                        If blnFrmShowMsg = False Then
                            ' The last argument is the audit label for this action. Passing
                            ' blnFrmShowMsg = True skips the audit, so the same action can be
                            ' dispatched again without a second audit row.
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        End If

                        ' In "V" mode the page does not run the draft handler itself. The
                        ' requested letter is stored under the page id plus "CALLED". For example,
                        ' page id "S7" gives Session("S7CALLED") = "F", which lets the Add page
                        ' learn which action it was opened for.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "F")
                            FnChangeColValues("evOprtnTag", Action, False)
                            ' The entity columns and dataset fields are pushed to storage and
                            ' session before the redirect, so the target page can rebuild this
                            ' state.
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                ' Child pages add CHILD=YES to the query string, and the two URLs
                                ' are otherwise identical. Passing False as endResponse means the
                                ' response is not ended here. Execution continues through End
                                ' Select and runs the final storage calls as well.
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' Only the "F" and "C" handlers set the tag with True as the third
                            ' argument. Every other branch passes False.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcDraftAction()
                        End If
                    ' View has no "V" check and no redirect. It always sets the tag to "V" and
                    ' reopens the main page view through ProcMainPgOpenAction.
                    Case "V"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        End If
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcMainPgOpenAction()

                    Case "D"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        End If

                        ' Delete follows the same pattern as Draft. It redirects from "V" mode
                        ' with CALLED = "D", and otherwise sets the tag to "D" and calls
                        ' ProcDeleteAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "D")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcDeleteAction()

                        End If

                    Case "N"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        End If

                        ' Add redirects from "V" mode with CALLED = "N". From any other tag it
                        ' runs ProcAddAction in place.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "N")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcAddAction()
                        End If

                    Case "M"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        End If

                        ' Modify redirects from "V" mode with CALLED = "M". From any other tag it
                        ' runs ProcEditAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "M")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcEditAction()
                        End If

                    Case "Z"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        End If

                        ' Cancel is the only branch that treats child and non-child pages
                        ' differently in "V" mode. A non-child page redirects and exits at once. A
                        ' child page records CALLED = "Z" and sets the tag, but does not redirect,
                        ' and continues to the child check below.
                        If FnRtnColValue("evOprtnTag") = "V" Then

                            Session.Add(StrPgId & "CALLED", "Z")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = False Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                                ' Exit Function here skips the storage calls after End Select.
                                ' State was already stored just above, so it is not written twice.
                                Exit Function
                            End If
                        End If

                        ' Every Cancel on a child page ends here. ProcBtnUp runs, BtnTriggered is
                        ' set to "BtnUp" in session, and the function exits. ProcCancelAction and
                        ' the final storage calls are both skipped. The tag is left unchanged
                        ' unless the "V" block above already set it to "Z".
                        If IsChildPage = True Then
                            ProcBtnUp()
                            Session("BtnTriggered") = "BtnUp"
                            Exit Function
                        End If

                        ' This point is reached only by a non-child page whose tag was not "V".
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    Case "C"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        End If

                        ' Confirm redirects from "V" mode with CALLED = "C". Otherwise it is the
                        ' second branch, with Draft, that passes True when setting the tag.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "C")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcConfirmAction()
                        End If
                    Case "A"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        End If

                        ' Approval redirects from "V" mode with CALLED = "A". Otherwise it sets
                        ' the tag to "A" and calls ProcApprovalAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "A")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcApprovalAction()
                        End If
                    Case "R"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                        End If

                        ' Reject redirects from "V" mode with CALLED = "R". Otherwise it sets the
                        ' tag to "R" and calls ProcRejectAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "R")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcRejectAction()
                        End If
                    Case "L"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        End If

                        ' Clear redirects from "V" mode with CALLED = "L", like the other actions.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "L")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            ' Unlike every other local handler, Clear does not set the tag to its
                            ' own letter first. ProcClearAction runs with the tag the page already
                            ' had.
                            ProcClearAction()
                        End If
                    ' Print has no "V" check and never redirects. It always runs here and restores
                    ' the earlier tag afterwards, so printing leaves the page in the same mode.
                    Case "P"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        End If
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcPrintAction()
                        ' The tag saved in ViewState at the top is put back. Following handlers
                        ' and storage calls then see the mode from before the print, not "P".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    Case "H"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        End If

                        ' History redirects from "V" mode with CALLED = "H". Otherwise it sets the
                        ' tag to "H" and calls ProcGetHistoryAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "H")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetHistoryAction()
                        End If

                    Case "G"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If

                        ' GetDraft redirects from "V" mode with CALLED = "G". Otherwise it sets
                        ' the tag to "G" and calls ProcGetDraftAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "G")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetDraftAction()
                        End If

                    Case "U"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If

                        ' GetUnauthorised redirects from "V" mode with CALLED = "U". Otherwise it
                        ' sets the tag to "U" and calls ProcGetUnauthorised.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "U")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcGetUnauthorised()
                        End If
                    Case "E"
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        End If

                        ' Execute redirects from "V" mode with CALLED = "E". The local path
                        ' differs from most actions because it restores the earlier tag
                        ' afterwards.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrPgId & "CALLED", "E")
                            FnChangeColValues("evOprtnTag", Action, False)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrPgId & "&MPT=" & StrMnuPrt & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else

                            FnChangeColValues("evOprtnTag", Action, False)
                            ProcExecuteAction()
                            ' As with Print, the tag goes back to the value saved at the top. From
                            ' tag "M", for example, Execute sets "E", runs ProcExecuteAction, and
                            ' returns to "M".
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                        End If
                End Select
                ' This runs after every branch that does not exit early, including the redirect
                ' paths, because the redirects do not end the response. It stores any tag or field
                ' changes the handlers made, so the next request sees them.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()

            Catch
                ' The bare Throw rethrows the same exception with its original stack trace, so any
                ' error from a handler, audit call or redirect reaches the caller unchanged.
                Throw

            End Try
        End Function


#End Region

#End Region

    End Class
End Namespace
