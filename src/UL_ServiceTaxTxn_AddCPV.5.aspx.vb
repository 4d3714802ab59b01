' Turns a one-letter toolbar action code into the matching page behaviour. Each request starts
' with an optional audit record, then checks the operation tag read through
' FnRtnColValue("evOprtnTag"). When that tag is "V" (view), most actions do not run here: the
' requested code is stored in session under the screen id plus "CALLED", entity columns and
' dataset fields are saved, and the browser is sent to StrAddPageName with query values rebuilt
' from the hidden field HdnPageQryStrVal. Otherwise the tag is set to the action and the matching
' Proc handler runs on this page. "V" and "P" never take the redirect path, and "P" and "E"
' restore the previous tag from ViewState after they run. The entity and dataset state is saved
' again when the select ends, unless the cancel path exits early.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Script.Services
Imports System
Imports System.Math
Imports System.Web.UI.HtmlControls
Imports WELNONO
Imports WELNONOFRW
Imports OM_FAS
Imports DAL_FAS

Namespace WELNONO
Partial Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page
#Region "Section for Toolbar Actions"
    ''' <summary>
    ''' Action is one of the letters matched by the Select Case below; any other letter matches no
    ''' case and only reaches the two trailing save calls. When blnFrmShowMsg is True, every audit
    ''' insert is skipped, but the rest of each branch runs unchanged. The function never assigns a
    ''' return value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And Right(Me.FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Keeps the last character of the tag as it was before this action. For example, if
            ' the tag is "V", PreTBAction becomes "V", and after a print the tag is set back to
            ' "V". It is stored in ViewState so the value belongs to this page's postback state.
            ViewState("PreTBAction") = Right(Me.FnRtnColValue("evOprtnTag"), 1)
            Dim strPgMnuId, strPgScrId, strUltimateMnuPgTag, strCurrentPgAcsDRCd As String
            ' The menu id, screen id, menu path and access rights are read from the hidden
            ' query-string field, not from Request.QueryString. This lets them be passed on
            ' unchanged in the redirect URLs below.
            strPgMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
            strPgScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            strUltimateMnuPgTag = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
            strCurrentPgAcsDRCd = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.AccessRights)
            Select Case Action
                ' Draft. Outside view mode this branch and the "C" branch pass True as the third
                ' argument to FnChangeColValues, while the other branches pass False.
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' Every audit call has the same form: the session's UNQID and evUsrId, the
                        ' menu id, today's date in Global_asax.DateFormat, and a label naming the
                        ' action. Only the label differs between branches.
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' View-mode hand-off: the action is not carried out on this page. Instead it
                    ' is recorded and the add page is opened. That page can then read the pending
                    ' letter from session.
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        ' The key is the screen id with "CALLED" appended. For screen id "S12" the
                        ' key is "S12CALLED" and it holds "F". HttpSessionState.Add replaces any
                        ' value already stored under that key, so only the latest pending action
                        ' is kept.
                        Session.Add(strPgScrId & "CALLED", "F")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ' The tag must be changed to the new action before the two save calls.
                        ' That way the saved state already carries "F" when the add page loads it.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages add CHILD=YES to the query string. Apart from that, the URLs
                        ' built in both arms are the same.
                        If IsChildPage = True Then
                            ' Passing False to Redirect does not end the response, so execution
                            ' continues to End Select and the two save calls run a second time.
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Outside view mode the draft is processed on this page once the tag is
                        ' set.
                        Me.FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no redirect path. The tag is always set to "V" and the main page open
                ' handler runs, even when the page is already in view mode.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    Me.FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                ' Delete follows the same hand-off pattern as draft. Outside view mode it runs
                ' ProcDeleteAction with the tag set to "D".
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        ' The pending letter "D" is kept under the same per-screen key used by
                        ' every other branch. A later action overwrites it.
                        Session.Add(strPgScrId & "CALLED", "D")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                ' Add. From view mode the add page is opened with "N" pending. Otherwise
                ' ProcAddAction runs on this page.
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "N")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                ' Modify. It uses the same hand-off as the other branches, with "M" stored as the
                ' pending action and ProcEditAction used outside view mode.
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "M")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel differs from the other branches because the page type decides the
                ' outcome. From view mode, a non-child page redirects and stops. A child page ends
                ' up calling ProcBtnUp whether or not it was in view mode.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "Z")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Only non-child pages redirect here, and the URL never has CHILD=YES. A
                        ' child page in view mode still has its tag set to "Z" and its state
                        ' saved, then falls through to the child check below.
                        If Not IsChildPage Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                            ' Leaving here skips the trailing save calls. The state was already
                            ' saved just above in this branch.
                            Exit Function
                        End If
                    End If
                    ' For a child page, cancel means going back through ProcBtnUp instead of
                    ' ProcCancelAction. The tag is not changed on this path, unless the view-mode
                    ' block above already set it to "Z".
                    If IsChildPage Then
                        ProcBtnUp()
                        ' The "BtnUp" marker is stored in session after ProcBtnUp returns, so that
                        ' other code can tell the last trigger was the up button.
                        Session.Item("BtnTriggered") = "BtnUp"
                        ' Exit Function skips the trailing save calls for child-page cancels.
                        Exit Function
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ' For a non-child page not in view mode, the tag becomes "Z" before
                        ' ProcCancelAction runs.
                        ProcCancelAction()
                    End If
                ' Confirm. Like "F", the non-view path passes True to FnChangeColValues before
                ' ProcConfirmAction runs.
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "C")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval. From view mode "A" is stored as pending and the add page opens.
                ' Otherwise ProcApprovalAction runs with the tag set to "A".
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "A")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                ' Reject. It follows the same pattern, with "R" pending or ProcRejectAction run on
                ' this page.
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "R")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                ' Clear. Outside view mode ProcClearAction runs without changing the tag, so the
                ' tag keeps its earlier value, for example "M" during a modify.
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "L")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ProcClearAction()
                    End If
                ' Print has no view-mode redirect. The tag is "P" only while ProcPrintAction runs.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    Me.FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' Restores the tag saved at the start. For example, if the page was at "M",
                    ' the tag reads "M" again after printing, so the print does not change the
                    ' page's mode.
                    Me.FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                ' History. From view mode "H" is handed to the add page. Otherwise
                ' ProcGetHistoryAction runs with the tag set to "H".
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "H")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                ' Get draft. It uses the usual view-mode hand-off, and outside view mode
                ' ProcGetDraftAction runs with the tag set to "G".
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "G")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                ' Get unauthorised. "U" is stored as pending from view mode. Otherwise
                ' ProcGetUnauthorised runs on this page.
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "U")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                ' Execute. Outside view mode it works like print: the tag is set to "E" only while
                ' ProcExecuteAction runs.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If (Me.FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strPgScrId & "CALLED", "E")
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(Me.StrAddPageName + "?ACR=" + strCurrentPgAcsDRCd + "&MID=" + strPgMnuId + "&SCR=" + strPgScrId + "&MPT=" + strUltimateMnuPgTag + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        Me.FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Puts back the tag saved in PreTBAction. This happens only on the
                        ' non-view path, because the view-mode path keeps "E" for the add page.
                        Me.FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If
            End Select
            ' These save calls run after every branch that did not exit early, including the
            ' redirect paths. They persist any tag change and the state left by the Proc handler.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' Throw on its own rethrows the caught exception with its original stack trace, so
            ' callers see the failure from the handler that raised it.
            Throw
        End Try

    End Function
#End Region
End Class
End Namespace
