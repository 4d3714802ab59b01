' Runs a one-letter toolbar action for this page: it writes a screen audit entry unless the caller
' turns that off, then either sends the page through a reload or calls the handler routine for
' that action. The state it shares is the operation tag (read with FnRtnColValue and written with
' FnChangeColValues), the ViewState entry PreTBAction, and session keys. The hidden field
' HdnPageQryStrVal supplies the menu, screen, path and ACR values used in audit entries and
' redirect URLs. Most paths end by saving entity columns and dataset fields through
' AsgnEntColintoStorage and AsgnDsfldsintoSession; only the Cancel action has exits that skip that
' final pair.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports WELNONO.ControllerLayer
Imports WELNONO.DAL_FAS
Imports WELNONOFRW.FRW
Imports WELNONO.Utils

Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Action is the toolbar letter. When blnFrmShowMsg is True, only the audit call in each case
    ''' is skipped; every other step runs the same. An Action that matches no Case still updates
    ''' PreTBAction and still runs the two storage calls after End Select.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' This keeps only the last character of the tag as it stood before the action. Print
            ' and Execute set the tag back to this value after their handlers run. Example: if the
            ' tag is "V", PreTBAction becomes "V", and a later Print restores "V".
            Me.ViewState.Item("PreTBAction") = Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1)
            ' These are the positions of the values inside HdnPageQryStrVal.Value, as
            ' FnRetPageHdnVal reads them. The four results become the MID, SCR, MPT and ACR
            ' parameters of each redirect URL.
            Const MnuIdPos As Integer = 1
            Const ScrIdPos As Integer = 2
            Const MnuPathPos As Integer = 3
            Const AcrPos As Integer = 4
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos)
            ' StrScrId is used twice: it goes into the URL, and it is the prefix of the session
            ' key that holds the action carried across a reload.
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrIdPos)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuPathPos)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, AcrPos)
            ' Most cases follow one pattern: write the audit entry, then either take the view-mode
            ' reload or set the tag and call the handler. The exceptions are View, which always
            ' runs in place; Print, which never reloads and restores the tag afterwards; Cancel,
            ' which branches on child pages; and Clear, which leaves the tag as it is.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit entry gets the session's unique id, the literal "Screen", the
                        ' user id, the menu id (read again from the hidden field, the same value
                        ' as StrMnuId), and today's date formatted with Global_asax.DateFormat.
                        ' The last argument is a label; the other cases differ only in that label.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A record opened by View is not changed here. The chosen action is stored in
                    ' the session under StrScrId & "CALLED", the tag and field values are saved,
                    ' and the add page is reloaded to carry the action out. This is how a viewed
                    ' record moves the page into edit mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' A child page adds CHILD=YES, so that marker carries through into the
                        ' reloaded request.
                        If IsChildPage Then
                            ' Passing False does not end the response, so execution continues
                            ' after the redirect. It leaves the Select and reaches the storage
                            ' calls at the end, which then run a second time in the same request.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and Confirm are the only cases that pass a third argument, True,
                        ' when they set the tag.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' View has no view-mode check. Even if the tag is already V, it is set again
                    ' and ProcMainPgOpenAction runs in place, with no reload.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, the tag becomes D before ProcDeleteAction runs, so
                        ' the handler sees the delete tag.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Add takes the same path as the other record actions: a reload from view
                        ' mode, otherwise the tag becomes N and ProcAddAction runs.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ' Modify keeps the same order: the tag is set first, then ProcEditAction
                        ' runs.
                        ProcEditAction()
                    End If
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' On a page that is not a child page, the redirect is followed by Exit
                    ' Function. The two storage calls have already run just above, so the final
                    ' pair is skipped.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' A child page in view mode does not reload. Its tag becomes Z and its
                        ' fields are stored, and then execution falls through to the child-page
                        ' block below.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' On any child page, whether or not it was in view mode, Cancel runs ProcBtnUp
                    ' instead of ProcCancelAction. It records "BtnUp" in Session("BtnTriggered")
                    ' and returns before the final storage calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If

                    ' This point is reached only by a page that is not a child page and is not in
                    ' view mode.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Confirm passes True as the third argument, as Draft does, before
                        ' ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Approval and Reject use the standard pattern. Each sets its own tag
                        ' letter before calling its handler.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    ' Clear still takes the view-mode reload, and its tag changes only on that
                    ' path.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, Clear is the only action that calls its handler
                        ' without setting the tag first. ProcClearAction therefore runs with the
                        ' previous tag still in place.
                        ProcClearAction()
                    End If

                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' Print never checks for view mode and never reloads. The tag is P only while
                    ' ProcPrintAction runs. Example: a page in view mode with tag V prints under P
                    ' and then goes back to V.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' The stored value is the single character saved in PreTBAction at entry.
                    ' Print therefore never leaves the tag changed.
                    FnChangeColValues("evOprtnTag", Me.ViewState.Item("PreTBAction"))

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' History, GetDraft and GetUnauthorised all follow the standard pattern: a
                        ' reload from view mode, otherwise set the tag and call the matching Proc
                        ' routine.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If

                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuIdPos), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    ' Execute takes the view-mode reload like the record actions. Outside view
                    ' mode it behaves like Print: the tag is set for the handler and then
                    ' restored.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", Action)
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' The restore happens only on this branch. After a view-mode reload, the
                        ' tag stays E in the stored fields.
                        FnChangeColValues("evOprtnTag", Me.ViewState.Item("PreTBAction"))
                    End If
            End Select
            ' This runs after every case except Cancel's early exits. It also runs after the
            ' view-mode redirects, because those did not end the response. The saved storage and
            ' session therefore reflect any tag or field changes made by the handler.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Throw with no argument rethrows the same exception with its original stack trace, so
            ' this Catch adds no handling of its own.
            Throw
        End Try
    End Function

End Class
End Namespace
