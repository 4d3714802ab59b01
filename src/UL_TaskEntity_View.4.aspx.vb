' Routes toolbar actions for the task entity view page: each one-letter action code writes an
' audit entry, updates the "evOprtnTag" column and then either hands off to the add page or runs
' this page's own handler. When the current tag is "V", the action code is saved in session under
' the page name plus "CALLED", and control values are copied into storage and session. The browser
' is then redirected to the add page, using the query values kept in the hidden field. In any
' other mode the matching Proc...Action method runs in place. The tag column,
' ViewState("PreTBAction") and session entries carry state between requests, and storage and
' session are copied again after the Select unless a Cancel branch exits early.
#Region "Imports"

Imports System
Imports WELNONO.FRW.TTUtils
Imports TaskAttributesBE
Imports TasksBE
Imports CommonBE
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Math
Imports System.Drawing

#End Region

Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

#Region "Fuctions and Methods"

#Region "FnToolbarActions"
    ''' <summary>
    ''' Action is the toolbar code matched by the Select below. When blnFrmShowMsg is True the audit
    ''' insert is skipped for every case, and the Draft and Confirm non-view branches pass True as
    ''' the third argument of FnChangeColValues. No value is ever assigned to the function result,
    ''' so callers get Nothing back.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Keeps the last character of the tag as it was before any case changes it. Execute
            ' restores the tag from this value after its handler runs. For a one-character tag
            ' such as "M", Right returns "M" itself.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            Dim MenuId As String
            Dim PgMptCd As String
            Dim PgAcronym As String
            Dim PageName As String
            ' The hidden field packs the page's query values by position: 1 is the menu id, 2 the
            ' page name, 3 the MPT code and 4 the acronym. All four go back into the redirect
            ' query string, and position 1 is also passed to every audit call.
            MenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            PageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            PgMptCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            PgAcronym = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' A code that matches no case still reaches the storage and session copy after End
            ' Select.
            Select Case Action
                Case "F" 'Draft
                    If blnFrmShowMsg = False Then
                        ' The audit arguments are the session unique id, the "Screen" type, the
                        ' user id, the menu id, today's date in the application's date format, and
                        ' an action label. Some labels differ from the toolbar letter: "N" logs
                        ' "Add", "A" logs "Approval" and "U" logs "GetUnauthorised".
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The "V" check selects the hand-off path: from view mode, the action is
                    ' carried out by the add page after a redirect, not on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The add page can read the requested action from this key. For example, a
                        ' page name "TaskView" gives session key "TaskViewCALLED" = "F".
                        ' HttpSessionState.Add replaces any value already stored under the key.
                        Session.Add(PageName & "CALLED", "F")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' The tag is changed first, so the values copied into storage and session
                        ' already carry the new action code when the add page reads them.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False leaves the response running, so execution goes on to
                            ' the copy after End Select. A child page adds "&CHILD=YES" to the
                            ' query, e.g. "?ACR=x&MID=1&SCR=p&MPT=m&CHILD=YES".
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        ' Here the third argument is True, unlike most other branches. Confirm's
                        ' non-view branch does the same.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                Case "V" 'View
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ' View never redirects: it sets the tag to "V" and reopens the main page in
                    ' place.
                    ProcMainPgOpenAction()
                Case "D" 'Delete
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete repeats the Draft pattern: a hand-off from view mode, or
                    ' ProcDeleteAction with the tag set to "D".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "D")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                Case "N" 'New
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    ' New follows the same split. From view mode the add page is opened with "N"
                    ' in session; otherwise ProcAddAction runs with the tag already "N".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "N")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M" 'Modify
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify from view mode goes to the add page with "M". In any other mode
                    ' ProcEditAction runs on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "M")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel takes paths that no other case uses. From view mode on a non-child page
                ' it redirects and returns at once, skipping the copy after End Select. From view
                ' mode on a child page it does not redirect and falls through to the child check
                ' below.
                Case "Z" 'Cancel
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "Z")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel calls ProcBtnUp and records "BtnUp" in session
                    ' instead of running ProcCancelAction. It returns before the copy after End
                    ' Select, in view mode or not.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Only a non-child page outside view mode reaches the ordinary cancel
                        ' handler, with the tag set to "Z".
                        ProcCancelAction()
                    End If
                Case "C" 'Confirm

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    ' Confirm from view mode hands off to the add page with "C". Otherwise the tag
                    ' is set with True as the third argument before ProcConfirmAction runs.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "C")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A" 'Approve
                    If (blnFrmShowMsg = False) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    ' Approve follows the common pattern; only the audit label, "Approval",
                    ' differs from the action name.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "A")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                Case "R" 'Reject
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    ' Reject hands off from view mode with "R", or runs ProcRejectAction with the
                    ' tag set to "R".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "R")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                Case "L" 'Clear
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    ' Clear hands off from view mode like the other actions.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "L")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        ' Outside view mode, Clear leaves the tag unchanged, so the current
                        ' operation mode stays in place while the form is cleared.
                        ProcClearAction()
                    End If
                Case "P" 'Print
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' Print only writes the audit entry and sets the tag to "P"; no handler or
                    ' redirect runs here.
                    FnChangeColValues("evOprtnTag", Action, False)
                Case "H" 'Get History
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' Get History hands off from view mode with "H", or runs ProcGetHistoryAction
                    ' in place.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "H")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                Case "G" 'Get Draft
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' Get Draft follows the same split and stores "G" in session before
                    ' redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "G")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                Case "U"    'Get Unauthorized
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Get Unauthorized hands off with "U", or runs ProcGetUnauthorised with the
                    ' tag set to "U".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "U")

                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                Case "E" 'Execute
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Convert.ToString(Session("UNQID")), "Screen", Convert.ToString(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' Execute from view mode redirects like the others; its in-place path below is
                    ' the only one that restores the previous tag.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(PageName & "CALLED", "E")
                        'Assign all the Control values to the dataset
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & PgAcronym & "&MID=" & MenuId & "&SCR=" & PageName & "&MPT=" & PgMptCd, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Execute marks the tag as "E" only while its handler runs and then puts
                        ' back the value saved at the top. For example, a tag of "M" becomes "E"
                        ' during ProcExecuteAction and "M" again afterwards, so the page stays in
                        ' its earlier mode.
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    End If
            End Select
            ' Each branch that does not exit early copies control values into storage and session
            ' once more. This captures changes made by the handler, or by the tag update in cases
            ' such as Print and View. After a redirect issued with False, this copy runs a second
            ' time in the same request.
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
