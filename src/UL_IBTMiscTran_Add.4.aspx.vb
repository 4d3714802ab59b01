' Dispatches a toolbar action letter for the miscellaneous-transaction add page, choosing between
' handing off to another page and running the matching local handler. The function reads the
' current operation tag from the column store and saves its last character in ViewState. It takes
' four values from the hidden query-string field and, unless called from a message prompt, writes
' one audit row whose label matches the letter. If the current tag is "V" (audited as "View"),
' most letters record themselves in Session, save entity and dataset state, and redirect to
' StrAddPageName; otherwise the tag is switched and the matching Proc handler runs.
Imports FFA_DAL
Imports FAS_DAL
Imports OM_FAS
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDateWeb
Imports WELNONO.FRW
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page

#Region " Toolbar Related Functions "

    ''' <summary>
    ''' Action is a single toolbar letter such as "F", "V" or "Z". When blnFrmShowMsg is True, every
    ''' branch skips its audit row but otherwise takes the same path as a normal click. A letter
    ''' that matches no Case does nothing here and still reaches the final state save after the
    ''' Select.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Holds the operation letter as it was before this call changes it. The "P" and "E"
            ' branches read it back to restore the tag after their handler runs, for example tag
            ' "V" goes to "P" for printing and then returns to "V".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field carries positional values that FnRetPageHdnVal picks out by index 1
            ' to 4. The four locals feed the redirect query strings as MID, SCR, MPT and ACR, in
            ' that order in the URL.
            Dim strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strKey1 = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Every branch except "V" and "P" repeats one pattern. If the current tag is "V", it
            ' redirects to StrAddPageName; otherwise it runs its own handler here. "L", "Z" and
            ' "E" vary that pattern, as noted at their branches.
            Select Case Action
                Case "F"
                    If Not blnFrmShowMsg Then
                        ' The audit call passes the session's unique id and user id, hidden value
                        ' 1 (the same value as strMID), today's date formatted with
                        ' Global_asax.DateFormat, and a label naming the action. Every later
                        ' branch passes the same arguments and changes only the label.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The tag is read before FnChangeColValues overwrites it, so the test sees the
                    ' mode the page was in when the button was pressed.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The Session key joins strKey1 with "CALLED", so for strKey1 "X12" the
                        ' key is "X12CALLED" holding "F". This records which action caused the
                        ' redirect.
                        Session.Add(strKey1 & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and dataset fields go into storage and Session before the
                        ' redirect. Redirect is called with False, so the response is not ended.
                        ' Execution continues through End Select to the second save at the bottom
                        ' of the function.
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        ' Child pages get "&CHILD=YES" appended. Apart from that, the two URLs are
                        ' identical.
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' "F" and "C" are the only branches that pass True as the third argument
                        ' to FnChangeColValues; every other call here passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' "View" never redirects. It sets the tag to "V" and reopens the main page
                    ' through ProcMainPgOpenAction, so a later click will take the redirect path
                    ' in the other branches.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Same hand-off as above for "D". Outside "V" mode, the delete is
                        ' processed in place.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "N", outside "V" mode, the tag becomes "N" before ProcAddAction
                        ' runs, so the handler sees the add mode.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "M", the tag becomes "M" before ProcEditAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' "Z" differs from the common pattern in two ways. In "V" mode it redirects
                    ' only when this is not a child page, and it leaves at once through Exit
                    ' Function, skipping the final save.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' On a child page, cancel always ends in ProcBtnUp, whether or not the
                    ' redirect block above ran. Trace: tag "V" on a child page first stores
                    ' Session and state, then reaches this check and calls ProcBtnUp. It never
                    ' reaches ProcCancelAction.
                    If IsChildPage Then
                        ProcBtnUp()
                        ' The button name is kept in Session. Exit Function then skips
                        ' ProcCancelAction and the final save at the bottom.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside "V" mode reaches the ordinary cancel path.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' As in "F", the confirm path passes True to FnChangeColValues before
                        ' ProcConfirmAction.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "A", the tag becomes "A" before ProcApprovalAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "R", the tag becomes "R" before ProcRejectAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other branches, "L" outside "V" mode does not change the tag
                        ' before its handler. The page keeps whatever mode it was in while
                        ' ProcClearAction runs.
                        ProcClearAction()
                    End If
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' "P" never redirects, even in "V" mode. The tag is set to "P" only while
                    ' ProcPrintAction runs and is then put back from ViewState, so printing leaves
                    ' the page mode unchanged.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "H", the tag becomes "H" before ProcGetHistoryAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "G", the tag becomes "G" before ProcGetDraftAction runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' For "U", the tag becomes "U" before ProcGetUnauthorised runs.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strKey1 & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage() : AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strKey1 & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' "E" restores the earlier tag after ProcExecuteAction, as "P" does. This
                        ' restore happens only in this non-"V" branch; the redirect branch above
                        ' leaves the tag as "E".
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If
            End Select
            ' This save runs after every branch except the two Exit Function paths in "Z". It
            ' repeats the save already done before redirects, and it captures whatever the Proc
            ' handlers changed.
            AsgnEntColintoStorage() : AsgnDsfldsintoSession()
        Catch
            ' Throw with no argument rethrows the caught exception with its original stack trace.
            ' Errors therefore reach the caller unchanged, and the final save is skipped.
            Throw
        End Try
    End Function


#End Region
End Class
End Namespace
