' Routes a one-letter toolbar action code to the matching screen operation for this page and
' writes an audit row for it. The current operation tag, evOprtnTag, decides the path. If the page
' is in view mode ("V"), most actions are not run here. Instead the action letter is stored in a
' session key, entity and data-source state are saved, and the browser is redirected to the add
' page with its query string rebuilt from the hidden field. On any other tag, the tag is set to
' the action and the matching Proc routine runs in place. The tag in force before the action is
' kept in ViewState so that Print and Execute can put it back afterwards.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTUtils
Imports System.Web.Script.Serialization
Imports System.Web.Configuration

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page

#Region "Functions/Subroutines called from Toolbar Control"

    ''' <summary>
    ''' Action is one of the letters handled by the Select below. A letter that matches no case
    ''' still reaches the final save of entity and data-source state. Passing blnFrmShowMsg as True
    ''' skips every audit insert, so calls made from a message-box flow do not log the action a
    ''' second time. Errors are rethrown unchanged by the Catch.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        Try

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Right(..., 1) keeps only the last character of the current tag, so the saved value
            ' is a single letter even if the tag is longer. Print and Execute later restore this
            ' value after their temporary switch of the tag. Because it is kept in ViewState, it
            ' survives the postback.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field holds the page's query-string values by position. 1 is the menu
            ' id, which is also the screen id written to the audit trail. 2 is the detail
            ' screen id, which also prefixes the "CALLED" session key. 3 is the menu path and 4 is
            ' the ACR value. The redirects rebuild the URL from them: part 4 goes to ACR, 1 to
            ' MID, 2 to SCR and 3 to MPT.
            Dim strMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strDtlScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Each case follows the same pattern: audit first, then a check on whether the tag is
            ' still "V". View, Print and Clear differ from that pattern, and Cancel has its own
            ' child-page handling.
            Select Case Action

                ' Draft: from view mode the work is handed to the add page. Otherwise the draft is
                ' processed on this page.
                Case "F" 'Draft

                    If blnFrmShowMsg = False Then
                        ' The audit row records the session's unique id, the user id, the menu id
                        ' from hidden-field position 1, today's date formatted with
                        ' Global_asax.DateFormat, and a label for the action. The same argument
                        ' layout is used in every case below.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' "V" means the page is showing a record read-only. Every action guarded this
                    ' way moves to the add page rather than running here.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "F")
                        'Set EvOprtnTag to Draft Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assing Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the request.
                            ' Execution therefore continues past the Select, and the state saves
                            ' at the end of the method run once more before the redirect response
                            ' is sent. CHILD=YES is appended only for child pages so the add page
                            ' opens in the same mode.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else

                        ' Draft is one of only two cases, with Confirm, that pass True as the
                        ' third argument to FnChangeColValues. Keep that argument if this call is
                        ' edited.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()

                    End If

                ' View: there is no view-mode check and no redirect. It always sets the tag to "V"
                ' and reopens the main page.
                Case "V" 'View/Back

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action)
                    ' After this call the tag is "V", so the next toolbar action taken from this
                    ' state goes down the redirect branch.
                    ProcMainPgOpenAction()

                ' Delete: from view mode the request is handed to the add page under the "D"
                ' session marker. From any other tag the delete runs here.
                Case "D" 'Delete

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    ' The add page can read the session key strDtlScrId & "CALLED" to learn which
                    ' action sent the user there. Session.Add overwrites an earlier value stored
                    ' under the same key.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "D")
                        'Set EvOprtnTag to Delete Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assing Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        ' The tag is changed before ProcDeleteAction runs, so that routine sees
                        ' "D" as the current operation.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()

                    End If


                ' Add/New follows the same two-way split, using "N" as both the session marker and
                ' the tag.
                Case "N" 'Add/New

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "N")
                        'Set EvOprtnTag to inset Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assing Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        ' Outside view mode, setting the tag to "N" before ProcAddAction puts the
                        ' page into insert state for that routine.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()

                    End If

                ' Modify uses "M" for both the session marker and the tag.
                Case "M" 'Edit/Modify

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    ' Edits are never started on a view-mode page. They always pass through the
                    ' add page first.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "M")
                        'Set EvOprtnTag to Edit Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        ' The tag is set to "M" before ProcEditAction, which matches the order
                        ' used in the other in-place branches.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()

                    End If

                ' Cancel differs from the other cases. A child page never redirects, and even from
                ' view mode it ends in ProcBtnUp.
                Case "Z" 'Cancel

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' From view mode both page types set the "Z" marker, change the tag and save
                    ' state. After that, only non-child pages leave for the add page.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "Z")
                        'Set EvOprtnTag to Cancel Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage <> True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                            ' Exit Function skips the state saves after the Select. They were
                            ' already done a few lines above in this branch.
                            Exit Function
                        End If

                    End If

                    ' This check is reached by every child page, whether or not it was in view
                    ' mode. The child cancel is handled by ProcBtnUp, and ProcCancelAction is not
                    ' run.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' This session flag records that the last cancel went through ProcBtnUp.
                        ' Exiting right after it also skips the final state saves.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If

                    ' Only non-child pages outside view mode get here. There the tag becomes "Z"
                    ' and the normal cancel runs.
                    FnChangeColValues("evOprtnTag", Action)
                    ProcCancelAction()

                ' Confirm: from view mode the work is handed to the add page. Otherwise the
                ' confirmation runs here.
                Case "C" 'Confirm

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    ' The "C" marker tells the add page that the confirmation started from view
                    ' mode.
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "C")
                        'Set EvOprtnTag to Confirm Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        ' Like Draft, Confirm passes True as the third argument to
                        ' FnChangeColValues.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()

                    End If

                ' Approval follows the same pattern as Confirm and uses "A" as its marker and tag.
                Case "A" 'Approval

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "A")
                        'Set EvOprtnTag to Approval Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ' The tag is set to "A" before ProcApprovalAction runs, so that routine
                        ' sees approval as the current operation.
                        ProcApprovalAction()

                    End If

                ' Reject mirrors Approval and uses "R" as its marker and tag.
                Case "R" 'Reject

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "R")
                        'Set EvOprtnTag to Reject Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()

                    End If

                ' Clear: from view mode it redirects like the other actions. On any other tag, the
                ' tag is left as it is.
                Case "L" 'Clear


                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "L")
                        'Set EvOprtnTag to Clear Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        ' Unlike the other in-place branches, Clear does not change evOprtnTag
                        ' first. ProcClearAction therefore runs under whichever operation was
                        ' already active.
                        ProcClearAction()

                    End If


                ' Print never redirects. It runs on this page in every mode.
                Case "P" 'Print

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' The tag is set to "P" only for the print call. For example, if the page was
                    ' in "M", the tag becomes "P" while ProcPrintAction runs and then returns to
                    ' "M".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Restoring the letter saved in ViewState keeps the page in the operation it
                    ' had before printing.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                ' History uses "H" as its marker and tag. From view mode it goes through the add
                ' page; otherwise history is fetched here.
                Case "H" 'History

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "H")
                        'Set EvOprtnTag to History Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()

                    End If

                ' GetDraft uses "G". Outside view mode, ProcGetDraftAction runs with the tag set
                ' to "G".
                Case "G" 'GetDraft

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "G")
                        'Set EvOprtnTag to GetDraft Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()

                    End If

                ' GetUnauthorised uses "U". Outside view mode, ProcGetUnauthorised runs with the
                ' tag set to "U".
                Case "U" 'GetUnauthorised

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "U")
                        'Set EvOprtnTag to GetUnauthorised Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()

                    End If

                ' Execute redirects from view mode like the other actions. When it runs here, it
                ' restores the earlier tag afterwards, as Print does.
                Case "E" 'Execute

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'Add Session value that this function is called from here
                        Session.Add(strDtlScrId & "CALLED", "E")
                        'Set EvOprtnTag to Execute Flag
                        FnChangeColValues("evOprtnTag", Action)
                        'Assign Values to Entity Object
                        AsgnEntColintoStorage()
                        'Assign DataSource valued
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMnuId & "&SCR=" & strDtlScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ' ProcExecuteAction runs while the tag is temporarily "E".
                        ProcExecuteAction()
                        ' After execution the tag returns to the letter saved at the start. For
                        ' example, a page in "N" stays in add mode once Execute has finished.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))

                    End If

            End Select


            ' These saves run after every case that does not exit early, including the redirect
            ' branches, because the non-ending redirect lets execution reach this point. This
            ' keeps storage and session in step with any tag or field changes made by the Proc
            ' routines.
            AsgnEntColintoStorage()
            'Assign DataSource valued
            AsgnDsfldsintoSession()

        Catch
            ' The exception is rethrown as it is, so the caller receives the original error. The
            ' empty Finally adds nothing.
            Throw
        Finally
        End Try
    End Function

#End Region

End Class
End Namespace
