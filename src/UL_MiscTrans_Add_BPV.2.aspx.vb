' Handles toolbar clicks on a page that works with one record. A single-letter action code is
' matched to a handler, an audit row is written, and the page's current operation tag is updated.
' The tag, kept through FnRtnColValue and FnChangeColValues, decides the route taken. If the page
' is in view mode ("V"), the action is recorded in session, the form state is saved, and the
' browser is sent to StrAddPageName. Otherwise the matching Proc…Action routine runs on this page.
' Every path that does not exit early ends by saving entity columns to storage and dataset fields
' to session.
Imports System.Web.HttpContext
Imports System
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Xml.XPath
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Services
Imports System.Security.Permissions
Imports System.Web.UI.WebControls.Expressions
Imports System.Data.Linq
Imports TTClasses.ProcDeclarations
Imports TTControls
Imports TTControls.TTGridViewCntrl
Imports TTControls.TTTextBox
Imports TTControls.TTDropDownList
Imports TTControls.TTListBox
Imports TTControls.TTButton
Imports TTControls.TTLabel
Imports TTControls.ScrInfoClass
Imports TTControls.CmnFunctions
Imports TTControls.Limiters
Imports TTControls.FormDirection
Imports WELNONO.Global_asax
Imports DAL_FAS.DAL.DAL_FAS
Imports DAL_FAS.FAS
Imports System.Web.UI.DataVisualization.Charting
Imports System.IO.File
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports FAS_Utility
Imports OM_FAS.OM.OM
Imports OM_FAS
Imports OM_FAS.OM
Imports DAL_FAS.DAL
Imports DAL_FAS

Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPV
    Inherits System.Web.UI.Page

#Region "Functions based on Toolbar Events"

    ''' <summary>
    ''' Runs the toolbar action given by a one-letter code (F, V, D, N, M, Z, C, A, R, L, P, H, G,
    ''' U, E). Setting blnFrmShowMsg to True skips the audit row but leaves the rest of the flow
    ''' unchanged. Before the Select, the last character of the current tag is saved in
    ''' ViewState("PreTBAction"). That happens even for an unknown code, which matches no Case and
    ''' only reaches the trailing persistence calls.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim strAcr As String
            Dim strMID As String
            Dim StrScr As String
            Dim strMPT As String
            'Validation updated For Featured trans
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            'Save PreAction data for Actions doing on top of V(View)
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            'End Saving PreAction data for Actions doing on top of V(View)

            strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' FnRetPageHdnVal takes segments of the hidden query-string field by position: 1 is
            ' MID, 2 is SCR, 3 is MPT and 4 is ACR. These values are used both to build the
            ' redirect URL and to form the session key StrScr & "CALLED".
            StrScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Most branches follow one pattern. First comes an audit row. Then, if the tag is
            ' exactly "V", the code records the action and redirects; otherwise it sets the tag
            ' and calls the handler. View, Print, Clear and Cancel differ from this pattern in
            ' ways noted at their cases.
            Select Case Action
                Case "F"     'Draft
                    If Not blnFrmShowMsg Then
                        ' The audit call gets the session's UNQID and evUsrId, segment 1 of the
                        ' hidden field, today's date without a time part formatted with
                        ' DateFormat, and a label that names the action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Draft")
                    End If
                    ' The test compares the whole tag value with "V". ViewState("PreTBAction")
                    ' keeps only its last character.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The action letter is stored in session under the screen code plus
                        ' "CALLED", so the page reached by the redirect can read which toolbar
                        ' action started it.
                        Session.Add(StrScr & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The tag is changed to the new action before storage and session are
                        ' written. This means the saved state already carries the new action when
                        ' the redirected page loads.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Response.Redirect does not end the response, so
                            ' execution goes on past the Select. The trailing
                            ' AsgnEntColintoStorage and AsgnDsfldsintoSession calls then run a
                            ' second time. Child pages get "&CHILD=YES" added to the same query
                            ' string.
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as a third argument to FnChangeColValues. Confirm is
                        ' the only other branch that does this; every other branch calls it with
                        ' two arguments.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View never redirects. It sets the tag to "V" and reopens the main page through
                ' ProcMainPgOpenAction, and this happens even if the tag was already "V".
                Case "V"     'View
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()


                ' Delete follows the common pattern. From view mode it redirects with "D" in
                ' session; otherwise ProcDeleteAction runs on the current page.
                Case "D"     'Delete
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                ' Add follows the common pattern. From view mode it redirects with "N" in session;
                ' otherwise the tag becomes "N" and ProcAddAction runs.
                Case "N"     'Add
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Example: if the tag is "N" and Action is "M", PreTBAction becomes "N", the tag
                ' becomes "M" and ProcEditAction runs. If the tag had been "V", the code would
                ' instead store "M" in session and redirect.
                Case "M"     'Modify
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel has its own flow. From view mode on a non-child page, it redirects and
                ' returns at once. On a child page, whatever the tag, it calls ProcBtnUp and
                ' returns. Only a non-child page that is not in view mode sets the tag to "Z" and
                ' runs ProcCancelAction.
                Case "Z"     'Cancel
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' When the tag is "V" on a child page, this block saves state but does not
                        ' redirect. Control falls through to the IsChildPage branch below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                            ' Returning here skips the trailing persistence calls. That is
                            ' acceptable because the same two calls ran just before the redirect.
                            Exit Function
                        End If
                    End If
                    If IsChildPage Then
                        ' On a child page, Cancel does not change the tag here.
                        ' Session("BtnTriggered") is set to "BtnUp" after ProcBtnUp, and the early
                        ' exit skips the trailing persistence calls.
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                ' Confirm follows the common pattern. Like Draft, it passes True to
                ' FnChangeColValues before calling ProcConfirmAction.
                Case "C"     'Confirm
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval and Reject follow the common pattern exactly. They differ only in the
                ' audit label, the letter stored in session and the handler called.
                Case "A"     'Approval
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                Case "R"     'Reject
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                ' Clear is the only action whose handler branch leaves the tag unchanged.
                ' ProcClearAction runs with whatever tag was already set.
                Case "L"     'Clear
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ProcClearAction()
                    End If

                ' Print never redirects and does not check for view mode. The tag is "P" only
                ' while ProcPrintAction runs.
                Case "P"     'Print
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' The tag is restored from ViewState("PreTBAction"). For example, a tag of "M"
                    ' becomes "P" during printing and "M" again afterwards, before the trailing
                    ' persistence saves it.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                ' History, Get Draft and Get Unauthorised follow the common pattern. Each one's
                ' audit label matches its handler: "History", "GetDraft" and "GetUnauthorised".
                Case "H"     'History
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G"     'Get Draft
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                Case "U"     'Get Unauthorised
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If

                ' Execute follows the common pattern. In the handler branch it also restores the
                ' previous tag after running, as Print does.
                Case "E"     'Execute
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScr & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcr + "&MID=" & strMID + "&SCR=" & StrScr + "&MPT=" + strMPT + "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' The tag goes back to the value saved before the Select. After
                        ' ProcExecuteAction completes, the page stays in the mode it had before
                        ' Execute was clicked.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select
            ' Every path that reaches this point saves state here. That includes an action code
            ' with no matching Case. The persisted entity columns and session fields therefore
            ' match the tag value that was set last.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
