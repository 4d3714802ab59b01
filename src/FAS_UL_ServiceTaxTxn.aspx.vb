' Runs the page's toolbar: a one-letter action code is turned into an audit entry, a change to the
' operation tag and a call to the matching Proc handler, or a redirect to the add page. The
' operation tag, read through FnRtnColValue("evOprtnTag") and written through FnChangeColValues,
' is the shared state every branch checks and updates. When the tag is "V", most actions are not
' run here. Instead the code is stored in Session under the screen code plus "CALLED", storage and
' session are refreshed, and the browser is sent to StrAddPageName with the menu values from
' HdnPageQryStrVal. Print and Execute put back the tag's previous last character, kept in
' ViewState, after they run.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web
Imports TTUtils.CultureInfo
Imports TTUtils

Imports System.Configuration
Imports WELNONO.FAS_ULTxn_BO
Imports WELNONO.FAS_ULTxn_Extn_BO
Imports WELNONO.FAS_ULPopulate_BO
Imports WELNONO.ULTxn_CommonConfig_BO
Imports WELNONO.FAS_GLBSCommonFn1_DAL
Imports WELNONO.FAS_GLBSCommonFn1_BO
Imports WELNONO.FAS_SrvTaxTxn_BO
Imports WELNONO.FAS_SrvTaxTxn_DAL
Imports WELNONOFRW.FRW

#End Region


Namespace WELNONO
Partial Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region "Application's Toolbar Common Functions"

    ''' <summary>
    ''' Action is compared as a single character with the tag's last character, and each Case
    ''' matches one code. The function has no declared return type and sets no return value, so
    ''' callers get only its side effects. When blnFrmShowMsg is True, each branch skips its audit
    ''' insert, so an action repeated from a message box is audited only once.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        'function to handle the toolbar's actions
        '- in most of the cases when an action is performed, the
        '  old action is preserved to be replaced back... for example
        '  after requesting a '@LBLPRINT@' operation, the old operation
        '  is preserved so the '@LBLPRINT@' can be requested again

        'Action -> the action being requested
        'blnFrmShowMsg -> true if click from ShowMsg else false

        Try

            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Saved before any Case changes the tag, so the Print and Execute branches can restore
            ' it. Only the last character is kept. A tag of "M" stores "M", and the later restore
            ' writes back just "M".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' These four values are sent back on the add-page URL, so the add page gets the same
            ' menu, screen, menu path and ACR code as this page.
            Dim qsMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)    'To get Menu Id
            ' Positions 1 to 4 of the hidden query-string value hold these fields. Position 1 is
            ' also read again as the menu id in every audit call below.
            Dim qsScrCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)    'To get Screen Code
            Dim qsMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)        'To get Menu Path 
            Dim qsACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)        'To get ACR code

            ' A code that matches no Case writes no audit entry and changes no tag. It only
            ' reaches the storage and session refresh after End Select.
            Select Case Action


                'New Requirement - Audit Trial Process Starts
                Case "F"
                    ' Each audit call passes the session unique id, the user id, the menu id and
                    ' today's date formatted with Global_asax.DateFormat. Only the final label
                    ' changes from branch to branch, here "Draft".
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Edit Excution for draft
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If




                    ' In view mode the draft is not processed on this page. The requested code
                    ' goes into Session under the screen code followed by "CALLED", so with screen
                    ' code "S1" the key is "S1CALLED" with value "F". Session.Add replaces any
                    ' value already stored under that key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "F")
                        ' The tag is changed before storage and session are filled, so the saved
                        ' state already carries the new action code.
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ' Storage and session are filled here, before the redirect, so the state
                        ' is in place for the add page. Response.Redirect with False does not end
                        ' the request, so the code goes on to the two calls after End Select and
                        ' they run a second time.
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        ' The child flag adds "&CHILD=YES" as the last parameter. With ACR "a",
                        ' MID "1", SCR "S1", MPT "p" and type "T", the URL becomes StrAddPageName
                        ' & "?ACR=a&MID=1&SCR=S1&MPT=p&SCRTYP=T&CHILD=YES".
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft is one of only two branches, with Confirm, that pass True as the
                        ' third argument when running on this page. All other branches pass False.
                        Call FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()

                    End If
                ' Open has no view-mode check and never redirects. The tag is set to "V" first,
                ' and then ProcMainPgOpenAction loads the record.
                Case "V"

                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Open Transaction
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    'we are not checking 'V' case, in ProcMainPgOpenAction we will be setting 'V'
                    Call FnChangeColValues("evOprtnTag", Action, False)
                    'Code specific to the application
                    ProcMainPgOpenAction()

                ' Delete follows the shared pattern: audit, then either redirect from view mode or
                ' set the tag and run the handler on this page.
                Case "D"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Delete
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If


                    ' Same view-mode handoff as Draft, with "D" stored under the screen's CALLED
                    ' key.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "D")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add uses the same handoff. Outside view mode, the tag becomes "N" before
                ' ProcAddAction runs.
                Case "N"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Add
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "N")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                ' Modify uses the same handoff. Outside view mode, the tag becomes "M" before
                ' ProcEditAction runs.
                Case "M"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Modify
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "M")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Cancel is handled differently from the other branches, because the child-page
                ' test decides whether to redirect and whether the handler runs.
                Case "Z"

                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Cancel
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' From view mode only a non-child page redirects, and it leaves at once. A
                    ' child page still records "Z" and fills storage, then drops through to the
                    ' child branch below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "Z")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                            ' Leaving here skips the storage and session refresh after End Select.
                            ' It ran just above, so it is not repeated.
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel never calls ProcCancelAction and never sets the tag
                    ' in this block. ProcBtnUp runs, "BtnUp" is recorded in
                    ' Session("BtnTriggered"), and the function returns before the final refresh.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page that was not in view mode reaches this point.
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                ' Confirm passes True when it runs on this page, as Draft does, and False on the
                ' view-mode path.
                Case "C"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Confirm
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "C")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If


                ' Approval follows the shared pattern, storing "A" when handing off from view
                ' mode.
                Case "A"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Approval
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "A")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If


                ' Reject follows the shared pattern, storing "R" when handing off from view mode.
                Case "R"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Reject
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "R")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If


                ' Clear follows the shared pattern only in view mode.
                Case "L"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Clear
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "L")
                        Call FnChangeColValues("evOprtnTag", Action, False)

                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ProcClearAction()
                    End If


                ' Print has no view-mode check and no redirect. The tag is "P" only while
                ' ProcPrintAction runs, then goes back to the saved character, so Print can be
                ' chosen again from the same state.
                Case "P"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Print
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If


                    Call FnChangeColValues("evOprtnTag", Action, False)
                    'Code specific to the application
                    ProcPrintAction()
                    ' The value restored is the one captured at the start of this call. If
                    ' ProcPrintAction changes the tag, that change is overwritten.
                    Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History follows the shared pattern, storing "H" when handing off from view mode.
                Case "H"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For History
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "H")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)


                        ProcGetHistoryAction()

                    End If

                ' Get Draft follows the shared pattern, storing "G" when handing off from view
                ' mode.
                Case "G"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For GetDraft
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "G")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                ' Get Unauthorised follows the shared pattern, storing "U" when handing off from
                ' view mode.
                Case "U"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For GetUnauthorised
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "U")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()

                    End If

                ' Execute redirects from view mode like the others. When it runs here, it restores
                ' the previous tag afterwards in the same way as Print.
                Case "E"
                    If blnFrmShowMsg = False Then
                        'Audit Trail Insert For Execute
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(qsScrCode + "CALLED", "E")
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        Call AsgnEntColintoStorage()
                        Call AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & qsACR & "&MID=" & qsMnuId & "&SCR=" & qsScrCode & "&MPT=" & qsMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        Call FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' The tag is restored only on this path. After the view-mode redirect the
                        ' tag stays "E".
                        Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If


            End Select

            ' Every path reaches this point except Cancel's early exits, including paths that have
            ' just issued a redirect. A handler's changes to the tag or fields are therefore
            ' written to storage and session last.
            Call AsgnEntColintoStorage()
            Call AsgnDsfldsintoSession()

        Catch
            ' A bare Throw passes the original exception to the caller with its stack trace kept,
            ' and nothing is logged here.
            Throw
        End Try
    End Function

#End Region

End Class 
End Namespace
