' Routes a one-letter toolbar action code to this page's handlers and keeps the operation tag,
' session and audit trail in step with it. Unless blnFrmShowMsg is True, each action first writes
' a screen audit entry labelled with the action's name. Thirteen of the fifteen actions check
' whether the current "evOprtnTag" value is "V". If it is, they record the code in Session under
' the main page id plus "CALLED", set the tag, run AsgnEntColintoStorage and
' AsgnDsfldsintoSession, and redirect to StrAddPageName; otherwise they set the tag and call the
' matching Proc handler. Open and Print skip that check, and Print and Execute put the prior tag
' back from ViewState("PreTBAction") after their handler runs.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web.Script.Serialization
Imports WELNONO.Formula_Generic
Imports WELNONO.DAL_FAS
Imports WELNONOFRW
Imports WELNONO.FRW.TTAuditTrail
Imports WELNONO.OM_Tran_Fas
Imports WELNONO.OM_Mtr_Fas

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

#Region "Toolbar Control Methods"
    '******************************************************************
    'Class          :       UL_MiscTrans_BRV_Add_bulk
    'Function       :       FnToolbarActions
    'Description    :       This Function will Excecute necessary Toolbar Action Methods
    '******************************************************************
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        ' A code that matches no Case dispatches nothing but still reaches the storage calls after
        ' the Select. The function never assigns a return value, so callers always receive
        ' Nothing.
        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' The tag's last character is captured before any branch changes it, so it holds the
            ' value from before this action. For a one-letter tag such as "N", Right returns "N"
            ' itself.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            Dim PageMode As String
            Dim strScreenId As String
            Dim strMainPPgId As String
            Dim strAcrid As String

            ' Positions 1 to 4 of the hidden field value are read once here and reused in every
            ' redirect. Position 1 becomes MID, 2 becomes SCR and the session key prefix, 3
            ' becomes MPT and 4 becomes ACR.
            strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strMainPPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            PageMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Select Case Action
                Case "F" 'Draft
                    ' This call is skipped when blnFrmShowMsg is True, so a repeat call with that
                    ' flag set runs the action without writing a second audit entry. The entry
                    ' carries the session's UNQID and evUsrId, the screen id, today's date
                    ' formatted by Global_asax.DateFormat, and the label "Draft".
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    ' In the "V" state the handler is not called here; the request is redirected
                    ' to StrAddPageName instead.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add replaces any earlier value under the same key, so only the
                        ' latest action code is kept. With a main page id of ABC the key would be
                        ' ABCCALLED.
                        Session.Add(strMainPPgId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Both storage routines run before the redirect is issued. They run again
                        ' after the Select, because the redirect does not end the request.
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            ' Passing False to Response.Redirect leaves the request running, so
                            ' control continues to the storage calls after the Select. The child
                            ' and non-child URLs differ only by the trailing CHILD=YES.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as
                        ' FnChangeColValues' third argument; every other call uses two arguments.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' Open has no "V" check and no redirect branch. It always passes "V" to
                ' FnChangeColValues and calls ProcMainPgOpenAction.
                Case "V" 'Open
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                ' Delete follows the same two-way pattern as Draft: it redirects in the "V" state
                ' and otherwise calls ProcDeleteAction, with the audit label "Delete".
                Case "D" 'Delete
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                ' Add uses the same pattern; outside the "V" state it calls ProcAddAction after
                ' setting the tag to "N".
                Case "N" 'Add 
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                ' Modify stores "M" and, outside the "V" state, calls ProcEditAction rather than a
                ' handler named after the action.
                Case "M" 'Modify
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel is the only action that can leave early. In the "V" state a non-child
                ' page redirects and exits, skipping the storage calls after the Select, while a
                ' child page skips the redirect and falls through to the child branch below.
                Case "Z" 'Cancel
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    If (FnRtnColValue("evOprtnTag") = "V") Then
                        Session.Add(strMainPPgId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the data set value to data collection.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                            ' Exiting here stops the storage routines from running a second time
                            ' for this redirect, unlike the other actions' redirect paths.
                            Exit Function
                        End If
                    End If
                    ' Every child-page cancel, whether or not the tag was "V", calls ProcBtnUp,
                    ' records "BtnUp" in Session("BtnTriggered") and exits. As a result, neither
                    ' ProcCancelAction nor the final storage calls run for a child page.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside the "V" state reaches ProcCancelAction and
                        ' then the storage calls after the Select.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                Case "C" 'Confirm
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Like Draft, Confirm passes True as the third argument before calling
                        ' ProcConfirmAction.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Approval follows the common pattern, with the audit label "Approval" and
                ' ProcApprovalAction as its handler.
                Case "A" 'Approval
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                ' Reject follows the common pattern, with the audit label "Reject" and
                ' ProcRejectAction as its handler.
                Case "R" 'Reject
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L" 'Clear
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other actions, Clear outside the "V" state calls its handler
                        ' without changing the tag, so the tag keeps whatever value it had before
                        ' the click.
                        ProcClearAction()
                    End If
                ' Print changes the tag only while ProcPrintAction runs. With a prior tag of "N"
                ' it becomes "P" for the handler and is then set back to "N" from
                ' ViewState("PreTBAction").
                Case "P" 'Print
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                ' History follows the common pattern, with ProcGetHistoryAction as its handler.
                Case "H" 'History
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                ' GetDraft follows the common pattern, with the audit label "GetDraft" and
                ' ProcGetDraftAction as its handler.
                Case "G" 'GetDraft
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised follows the common pattern, calling ProcGetUnauthorised outside
                ' the "V" state.
                Case "U" 'GetUnauthorised
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                ' Execute redirects in the "V" state like the others. When it is handled here, it
                ' restores the prior tag after ProcExecuteAction in the same way as Print.
                Case "E"  'Execute
                    If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMainPPgId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage() 'Entity Mapping 
                        AsgnDsfldsintoSession() 'Assign the dataset value to data collection
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrid & "&MID=" & strScreenId & "&SCR=" & strMainPPgId & "&MPT=" & PageMode & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Only the handled Execute path restores the prior tag; after a "V"-state
                        ' redirect the tag was last set to "E" and is not restored.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select
            ' Every action reaches these calls except the Cancel paths that exit early, and so do
            ' codes that matched no Case. On redirect paths this is the second run of both
            ' routines in the same request.
            AsgnEntColintoStorage() 'Entity Mapping 
            AsgnDsfldsintoSession() 'Assign the data set value to data collection.
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
