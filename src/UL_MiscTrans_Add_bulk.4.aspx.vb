' Dispatches a one-letter toolbar action for this page: each action first writes a screen audit
' entry, then either leaves the view screen for the add page by redirect or runs this page's own
' handler for that action. The current operation lives in the "evOprtnTag" column value, read
' through FnRtnColValue and changed through FnChangeColValues, and each handler is called only
' after the tag has been switched to the new action. From the view screen, most actions store the
' tag and field values, record the requested action in session under the screen id, and redirect.
' The previous tag is kept in ViewState so print and execute can restore it afterwards.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports TTUtils
Imports System.Security.Cryptography
Imports DAL_FAS
Imports System.Web.Services
Imports TTDataAccess
Imports WELNONOFRW.FRW
Imports System.Data.OleDb


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Action is a single toolbar code. When blnFrmShowMsg is True, every branch skips its audit
    ''' write and otherwise behaves the same. A code that matches no Case does nothing but the
    ''' closing storage and session sync. Exceptions are rethrown unchanged, so callers see the
    ''' original error.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrModuleId As String
            Dim StrAcronemId As String
            Dim StrScreenId As String
            Dim strMenuPartId As String

            If (blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action) Then
            End If
            ' Captured before any branch changes the tag, and only its last character is kept, so
            ' a current tag of "M" is saved as "M". Print and the non-view execute path put this
            ' value back once their handler finishes.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field holds the screen context by position: 1 goes to StrModuleId, 2 to
            ' StrScreenId, 3 to strMenuPartId and 4 to StrAcronemId. The query string puts them in
            ' the order ACR, MID, SCR, MPT, so ACR carries position 4 and MID position 1.
            StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMenuPartId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcronemId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Most codes share one shape: audit, then if the tag is "V" hand off to StrAddPageName
            ' by redirect, otherwise switch the tag and call the matching Proc handler. "V" and
            ' "P" never redirect, and "Z" redirects only from a non-child page.
            Select Case Action
                Case "F"
                    ' Each code logs its own action text, here "Draft". The date passed is
                    ' Now.Date formatted with Global_asax.DateFormat, so it carries no time of
                    ' day.
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    ' A tag of "V" means the view screen is current. From there the action is not
                    ' carried out on this request; it is recorded and passed on through the
                    ' redirect below.
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        ' The key is the screen id followed by "CALLED", so each screen has its
                        ' own slot. For a screen id X the key is "XCALLED", and its value is the
                        ' action letter.
                        Session.Add(StrScreenId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The sync runs after the tag change, so what is stored already carries
                        ' the new action letter rather than "V".
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            ' Passing False to Redirect does not end the response, so execution
                            ' continues past the Select Case and the closing sync runs a second
                            ' time in the same request. Child pages add CHILD=YES to the query
                            ' string; otherwise the two URLs are identical.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and confirm are the only branches that pass True as the third
                        ' argument to FnChangeColValues; every other branch uses the two-argument
                        ' form.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View never redirects, whatever the current tag. It sets the tag to "V" and calls
                ' ProcMainPgOpenAction, and later actions on this screen then take the redirect
                ' path.
                Case "V"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                ' Delete, add, modify, reject, history, get draft and get unauthorised all follow
                ' the same two-way pattern, differing only in the audit text, the session value
                ' and the handler called.
                Case "D"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel breaks the common shape. A non-child page on the view screen redirects
                ' and exits at once, skipping the closing sync, because the same sync has just run
                ' above.
                Case "Z"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (Not IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' A child page never reaches ProcCancelAction. It calls ProcBtnUp, records
                    ' "BtnUp" in Session("BtnTriggered") and exits without the closing sync.
                    ' Coming from the view screen on a child page, the tag has already become "Z"
                    ' and been stored by the time this runs.
                    If (IsChildPage) Then ProcBtnUp() : Session("BtnTriggered") = "BtnUp" : Exit Function
                    ' Reached only on a non-child page whose tag was not "V".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()
                Case "C"
                    'audit trail inserted from page side
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Same True argument as draft. Confirm's audit text is still written here
                        ' unless blnFrmShowMsg is True.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ' An empty lblfilename.Text skips the rename. Otherwise fnrenamefile runs
                        ' first, and both paths then call ProcApprovalAction with the tag already
                        ' set to "A".
                        If (lblfilename.Text = "") Then
                            ProcApprovalAction()
                        Else
                            fnrenamefile()
                            ProcApprovalAction()
                        End If
                    End If
                Case "R"
                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L"

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")

                    If (FnRtnColValue("evOprtnTag") = "V") Then

                        Session.Add(StrScreenId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other codes, clear outside the view screen leaves the tag
                        ' unchanged, so ProcClearAction runs while the tag still holds the
                        ' previous action.
                        ProcClearAction()
                    End If
                ' Print runs in place on any screen and never redirects. The tag is "P" only while
                ' ProcPrintAction runs and then returns to the saved value, so from "M" the tag
                ' goes M, then P, then M.
                Case "P" ''"Print" --

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")

                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                Case "H"

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G"

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()

                    End If
                Case "U"

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()

                    End If

                ' Execute redirects from the view screen like the other codes. Outside it, the tag
                ' is set to "E" for ProcExecuteAction and then restored from ViewState, as print
                ' does.
                Case "E"

                    If (blnFrmShowMsg = False) Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")

                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(StrScreenId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcronemId & "&MID=" & StrModuleId & "&SCR=" & StrScreenId & "&MPT=" & strMenuPartId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If

            End Select
            ' Runs after every branch except the two early exits in cancel. Storage and session
            ' therefore hold whatever tag and values the handler left behind, including the
            ' restored tag after print or execute.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Rethrows with the original stack trace. Nothing is logged or rolled back here, so a
            ' failure inside a handler can leave the tag already changed.
            Throw
        End Try
    End Function

End Class
End Namespace
