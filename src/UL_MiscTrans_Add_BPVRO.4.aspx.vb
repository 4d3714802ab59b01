Imports System
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail
Imports TT.BusinessRules
Imports System.Math
Imports TTDataAccess.Provider_DB
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page
#Region "Function is used to perform the toolbar actions"

    ''' <summary>
    '''  Function is used to perform the toolbar actions like Save,Delete,Authorize,Reject...etc
    ''' </summary>
    '''  <param name="Action">Toolbar action code</param>
    ''' <remarks></remarks>

    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Every case follows one shape. It writes an audit row unless blnFrmShowMsg is True. In
        ' view mode ("V") it saves the new action to Session and hands off to the add page.
        ' Otherwise it sets the tag and runs the matching Proc routine locally.
        Try
            Dim strMID As String
            Dim strSCR As String
            Dim strMPT As String
            Dim strACR As String

            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Keeps the last character of the tag as it was before any case changes it. Print and
            ' Execute restore the tag from this value afterwards, so it must be captured before
            ' the Select.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden query-string value are MID, SCR, MPT and ACR. The
            ' redirects below rebuild the add page's query string from these four values.
            strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strSCR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            ' A code with no matching case does nothing here, but the storage calls after the
            ' Select still run.
            Select Case Action

                Case "F"

                    ' When blnFrmShowMsg is True no audit row is written. Every case repeats this
                    ' check.
                    If Not blnFrmShowMsg Then
                        ' The audit row stores the date only, formatted with
                        ' Global_asax.DateFormat, plus a fixed label naming the action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' From view mode the action is not carried out on this page. It is stored in
                    ' Session under the screen code plus "CALLED" and left for the add page to
                    ' pick up. Session.Add replaces any earlier value under the same key.
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "F") ''set Session action to Draft
                        ' The tag is changed before the screen values and field info are saved, so
                        ' it is already set when they are stored.
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Draft
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            ' Child pages add CHILD=YES so the add page opens as a child. Passing
                            ' False means the response is not ended. Execution carries on to the
                            ' storage calls after the Select.
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as the third
                        ' argument here. Keep this difference when editing.
                        FnChangeColValues("evOprtnTag", Action, True) ''set evOprtnTag column value to Draft
                        ProcDraftAction()

                    End If


                Case "V"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    ' View never checks the current tag. It always sets the tag to "V" and opens
                    ' the main page.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "D") ''set Session action to Delete
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Delete
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()

                    End If
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "N") ''set Session action to Add
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Add
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()

                    End If
                Case "M" ''Modify

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "M") ''set Session action to Modify
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Modify
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()

                    End If

                ' Cancel handles child pages differently from every other action.
                Case "Z" ''Cancel

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "Z") ''set Session action to Cancel
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Cancel
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        ' A child page in view mode is not redirected. It falls through to the
                        ' child-page handling below.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                            ' Leaving here skips the storage calls at the end. Both were already
                            ' made in this branch before the redirect.
                            Exit Function
                        End If
                    End If
                    ' A cancel on a child page never reaches ProcCancelAction and leaves the tag
                    ' unchanged. It runs ProcBtnUp, records "BtnUp" in Session, and returns before
                    ' the final storage calls.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"

                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If


                Case "C" ''Confirm

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "C") ''set Session action to Confirm
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Confirm
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                        ' This only leaves the Select. The storage calls after it still run.
                        Exit Select
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "A") ''set Session action to Approve
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Approve
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                        Exit Select
                    Else
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Approve
                        ' When a file name is shown, fnrenamefile runs before the approval.
                        If lblfilename.Text = "" Then

                            ProcApprovalAction()
                        Else
                            fnrenamefile()
                            ProcApprovalAction()
                        End If

                    End If


                Case "R" ''Reject
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "R") ''set Session action to Reject
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Reject
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                        Exit Select

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()

                    End If


                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "L") ''set Session action to Clear
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Clear
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        ' Clear, unlike the other actions, does not change the tag outside view
                        ' mode. The tag keeps its previous value.
                        ProcClearAction()
                    End If

                Case "P"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' Print switches the tag only for the length of ProcPrintAction. The next line
                    ' restores the value captured before the Select.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)

                Case "H"


                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "H") ''set Session action to History
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to History
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()

                    End If

                ' Get Draft and Get Unauthorised below follow the same view-mode hand-off as Add
                ' and Modify.
                Case "G"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "G") ''set Session action to Get Draft
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Get Draft
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()

                    End If
                Case "U"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "U") ''set Session action to Get Unauthorised
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Get Unauthorised
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()

                    End If

                Case "E"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then ''If the current action is loaded from view Tb then 
                        Session.Add(strSCR + "CALLED", "E") ''set Session action to Execute
                        FnChangeColValues("evOprtnTag", Action, False) ''set evOprtnTag column value to Execute
                        AsgnEntColintoStorage() ''Add screen value storage entity
                        AsgnDsfldsintoSession() ''Add datasource field Info to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" + strACR + "&MID=" + strMID + "&SCR=" + strSCR + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)

                        End If
                    Else
                        ' Like Print, Execute sets the tag only while ProcExecuteAction runs, then
                        ' puts back the earlier value.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)


                    End If

            End Select
            ' This runs after every case that does not exit early, including the redirect
            ' branches, because their redirects do not end the response. The values are then saved
            ' a second time, with the tag as it stands after the case.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' Rethrows with the original stack trace, so callers see the failure from inside the
            ' Proc routine.
            Throw
        End Try
        ' The function always returns Nothing, and callers get no result from it.
        Return Nothing
    End Function

#End Region

End Class
End Namespace
