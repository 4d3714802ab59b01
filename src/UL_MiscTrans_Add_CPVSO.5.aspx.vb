' Dispatches toolbar actions for this page: a one-letter action code drives an audit entry, a mode
' switch kept in the evOprtnTag column, and then either the matching Proc routine on this page or
' a redirect to the add page. When the screen is in view mode ("V"), most actions do not run in
' place. Instead they record the requested code in session under the screen code plus "CALLED",
' save entity and dataset state, and redirect with the query values read back from the hidden
' field. Every path that does not exit early saves the entity columns and dataset fields again
' after the Select.
Imports TTS.OM_FAS
Imports TTS.DAL_FAS
Imports System.Web.UI.WebControls
Imports WELNONOFRW
Imports System.Runtime.InteropServices

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page


#Region "Methods - Page Action Methods"


    ''' <summary>
    ''' Action is one of the toolbar codes handled below. An unmatched code runs no case, but still
    ''' updates PreTBAction and still stores state at the end. Passing blnFrmShowMsg as True
    ''' suppresses every audit insert in the cases below.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And (Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1) = Action) Then
            End If

            ' Captures the last character of the current operation tag before any case changes it.
            ' Print and Execute later restore the tag from this value, so they leave the screen in
            ' the mode it had before.
            ViewState("PreTBAction") = Microsoft.VisualBasic.Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field packs the page's query values by position: 1 is MID, 2 is SCR, 3 is
            ' MPT and 4 is ACR. The redirects rebuild the same query string from them. For
            ' example, ACR "A", MID "12", SCR "S1", MPT "M" and screen type "T" give
            ' "?ACR=A&MID=12&SCR=S1&MPT=M&SCRTYP=T".
            Dim strMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Most cases share one shape: an optional audit, then a test on view mode that chooses
            ' between redirecting and running locally. The exceptions are V, P and Z, and L also
            ' differs in its local branch.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' Each audit call passes the session's unique id, the user id, the
                        ' hidden-field MID, today's date formatted with the application date
                        ' format, and a label naming the action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The test reads the tag as it stands now, which is still the previous mode
                    ' because no case has changed it yet.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen code with "CALLED" appended, so screen "S1" stores
                        ' "S1CALLED" = "F". HttpSessionState.Add overwrites an existing key, so
                        ' only the latest requested action is kept.
                        Session.Add(strScr & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' The tag is changed first and the state is stored after it, so the saved
                        ' state already carries the new action code when the redirected request
                        ' reads it.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        ' A child page adds "&CHILD=YES" to the same query string, so the target
                        ' page can tell it was opened as a child.
                        If IsChildPage = True Then
                            ' Passing False as the second argument lets execution continue after
                            ' the redirect, so the state saving after the Select still runs.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft, like Confirm, passes an extra True argument to FnChangeColValues,
                        ' which the other cases do not.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View never redirects: it sets the tag to "V" and reopens the main page. It is
                ' also the mode that turns the other actions into redirects.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the shared shape. From view mode it hands off to the add
                    ' page; otherwise it deletes here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    ' Add from view mode redirects with "N" stored in session. Otherwise the add
                    ' routine runs on this page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify behaves the same way, storing "M" for the redirected page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If

                ' Cancel differs from the rest, and its outcome depends on both view mode and
                ' whether this is a child page.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' From view mode the tag and state are saved first. Only a non-child page then
                    ' redirects, and it leaves the function at once, so the state saving after the
                    ' Select is skipped.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' A child page reaches this point both from view mode and otherwise. It runs
                    ' ProcBtnUp, marks the session with "BtnUp" and exits without the final state
                    ' saving. Outside view mode its tag is never set to "Z".
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode switches the tag to "Z" and runs
                        ' the cancel routine.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If


                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    ' Confirm from view mode redirects like the others. The local branch passes
                    ' the same extra True argument as Draft.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    ' Approval follows the shared shape, storing "A" when it redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    ' Reject follows the shared shape, storing "R" when it redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    ' Clear from view mode redirects with "L" stored in session.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike every other local branch, Clear runs its routine without changing
                        ' the operation tag, so the screen keeps its current mode.
                        ProcClearAction()
                    End If
                ' Print has no view-mode branch and never redirects. It runs in place from any
                ' mode.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' The tag is "P" only while the print routine runs.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Restores the value captured at the top. If the screen was in view mode, it
                    ' returns to "V" once printing finishes.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' History follows the shared shape, storing "H" when it redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' Get Draft follows the shared shape, storing "G" when it redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Get Unauthorised follows the shared shape, storing "U" when it redirects.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' Execute from view mode redirects with "E" stored in session, like the shared
                    ' shape.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScr & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMId & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Locally, Execute sets its tag only while its routine runs.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Restores the tag captured at the top, the same way Print does, so
                        ' Execute does not leave the screen in execute mode.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select
            ' Runs after every case that did not exit early, including the redirect paths. Because
            ' those redirects do not end the request, this saves the entity columns and dataset
            ' fields a second time, after any changes the local routines made.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            Throw
        End Try
    End Function


#End Region

End Class
End Namespace
