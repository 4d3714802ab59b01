' Routes a one-letter toolbar code to the matching screen action for this view page. The current
' operation tag, read from the column storage through FnRtnColValue, decides the route. In view
' mode (tag "V") most actions record the button in session, save the entity columns and dataset
' fields, and redirect to the add page named by StrAddPageName. In any other mode the action's
' Proc routine runs on this page. The previous tag is kept in ViewState so that Print and Execute
' can restore it. Columns and fields are saved again at the end of each pass that does not exit
' early.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Text.RegularExpressions
Imports WELNONOFRW.FRW
Imports FAS_DAL


Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page


#Region "Function to call on Toolbar Button Event Action"
    ''' <summary>
    ''' Action is one of the letters F, V, D, N, M, Z, C, A, R, L, P, H, G or U; any other letter
    ''' matches no case, so only the final storage and session saves run. When blnFrmShowMsg is
    ''' True, every case skips its audit insert.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            'Purpose of the Function: capture the toolbar button clicked and run its action.

            If Not blnFrmShowMsg _
            And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then

                'when Auth is done

            End If
            ' Stores the last character of the operation tag before any case changes it. Example:
            ' the tag is "V" when Print is clicked, so PreTBAction becomes "V". The tag is "P"
            ' while ProcPrintAction runs and is then set back to "V".
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden query-string value is read by position: 1 is the menu id, 2 the
            ' screen number, 3 the MPT value and 4 the menu acronym. These map to MID, SCR, MPT
            ' and ACR in every redirect below.
            Dim strMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrNo = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPTVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strMnuAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)


            ' Most cases share one shape: an audit insert unless blnFrmShowMsg is set, then a
            ' branch on whether the tag equals "V". From view mode the action is handed to the add
            ' page by redirect. From any other mode the tag is set to the action letter and the
            ' action runs in place.
            Select Case Action
                Case "F" 'Draft
                    If Not blnFrmShowMsg Then
                        ' The audit row takes the session unique id, the user id, the menu id from
                        ' hidden-value position 1 and today's date in Global_asax.DateFormat. Each
                        ' case passes its own label.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' This test compares the whole tag with "V", while PreTBAction keeps only the
                    ' tag's last character.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The session key is the screen number followed by "CALLED". With screen
                        ' number 12 and a Draft click, the entry is "12CALLED" = "F", which
                        ' records which button led to the redirect.
                        Session.Add(strScrNo & "CALLED", "F")
                        ' The tag is changed before the two saves below so that the stored columns
                        ' carry the new action letter across the redirect.
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Redirect does not end the response. Execution
                            ' continues past the Select, and the saves at the bottom of the
                            ' function run again before the page finishes. CHILD=YES is appended
                            ' only when IsChildPage is set.
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft and Confirm pass a third argument of True to FnChangeColValues,
                        ' where the other cases pass only two.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If


                ' Main Page has no view-mode branch. It sets the tag to "V" and reopens the main
                ' page in place, so it never redirects.
                Case "V" 'Main Page
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                Case "D" 'Delete
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete clicked in view mode is not carried out here but handed to the add
                    ' page. ProcDeleteAction runs only when the tag is already something other
                    ' than "V".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If


                Case "N" ' New Button
                    If Not blnFrmShowMsg Then
                        ' The audit label for the New button is "Add", which differs from the
                        ' button's own caption.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Modify from view mode redirects with "M" in the session key. In any other mode
                ' ProcEditAction runs after the tag is set to "M".
                Case "M" 'Modify
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel differs from the other cases because a child page never redirects, not
                ' even from view mode.
                Case "Z" 'Cancel Button
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' Only a non-child page in view mode redirects here. Exit Function then
                        ' skips the final saves, unlike the other redirect paths, which fall
                        ' through to them.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' A child page, in any mode, runs ProcBtnUp, sets the session flag
                    ' "BtnTriggered" to "BtnUp" and exits without the final saves. A non-child
                    ' page reaches the Else branch only when the tag was not "V", and there
                    ' ProcCancelAction runs with the tag set to "Z".
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If

                ' Confirm follows the shared redirect pattern. In place, it sets the tag with the
                ' extra True argument, as Draft does, before ProcConfirmAction.
                Case "C" 'Confirm Button
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A" 'Approve Button
                    If Not blnFrmShowMsg Then
                        ' The audit label here is "Approval" rather than the button letter's name.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                ' Reject uses the same view-mode redirect as the others. ProcRejectAction runs
                ' only once the tag has been changed to "R".
                Case "R" 'Reject Button
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                Case "L" 'Clear Button
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' The in-place Clear branch does not change the tag, unlike every other
                        ' in-place branch, so the screen keeps its current mode after
                        ' ProcClearAction.
                        ProcClearAction()
                    End If

                ' Print runs in every mode and never redirects. The tag is "P" only while
                ' ProcPrintAction runs.
                Case "P" 'Print
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' The tag is restored from ViewState, so after printing it matches the value
                    ' from before the click, whatever mode that was.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                Case "H" 'History
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' History from view mode is sent to the add page under key screen number plus
                    ' "CALLED" with value "H". Otherwise ProcGetHistoryAction runs with the tag
                    ' "H".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If


                ' Get Draft and Get Unauthorised below share the same structure. Their in-place
                ' routines run with the tag set to "G" or "U".
                Case "G" 'Get Draft
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If

                Case "U" 'Get Unauthorised
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If

                ' Execute redirects from view mode like the other actions. Only its in-place
                ' branch puts the previous tag back afterwards, as Print does.
                Case "E" 'Execute
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrNo & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strMnuAcr & "&MID=" & strMnuId & "&SCR=" & strScrNo & "&MPT=" & strMPTVal & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' After ProcExecuteAction the tag is put back to the last character saved
                        ' in PreTBAction, so the mode the screen had before the click is kept.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If
            End Select
            ' These saves run after every case that does not call Exit Function, including the
            ' redirect paths, because their redirects pass False. Storage and session therefore
            ' hold the tag as each case left it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' The original exception is rethrown unchanged with its stack intact. Nothing is
            ' logged or handled here.
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
