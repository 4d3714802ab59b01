' Dispatches toolbar button actions for a page, keyed by a one-letter action code. Each code is
' written to the audit trail, stored in the evOprtnTag column, and then either run here by its
' Proc handler or, when the page is in view mode ("V"), passed to the add page by a redirect.
' State that must survive between postbacks is kept in the evOprtnTag column, in
' ViewState("PreTBAction"), in Session keys built from the screen page value, and in the entity
' storage and dataset session copies that AsgnEntColintoStorage and AsgnDsfldsintoSession refresh.
' The hidden field HdnPageQryStrVal supplies the values used to rebuild the query string, so it
' must be filled before any action that can redirect.
Imports TTSelector.GlobalTTSelector
Imports TTDataAccess.GlobalTTDataAccess
Imports TTDateWeb.TTDateField
Imports DAL_FAS.ListCollectionList
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports OM_FAS.OMCollection
Imports System.Linq
Imports DAL_FAS.CollectionClerkList
Imports WELNONO.Global_asax
Imports WELNONOFRW
Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "Functions"

	''**********************************************************************************************************************
	'Description: This Function handles all the functionality to be executed when any ToolBar BtnAction Clicks
	''***********************************************************************************************************************
    Private Function FnToolbarActions(ByVal Action As String, Optional blnFrmShowMsg As Boolean = False)
        ' Runs the toolbar action named by Action. Every branch except Print and an in-place Clear
        ' first rewrites evOprtnTag. With blnFrmShowMsg left False, each action writes one audit
        ' record. Passing True runs the same branch without an audit record. Any action code not
        ' listed below only reaches the two storage calls after the Select.
        Try
            If ((Not blnFrmShowMsg) And Right(FnRtnColValue("evOprtnTag"), 1) = Action) Then
            End If

            ' The last character of the current tag is saved before any branch changes it. Print
            ' and an in-place Execute read it back to restore the tag once their handler has run.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' Parts 1 to 4 of the hidden page value are carried unchanged into redirects as MID,
            ' SCR, MPT and ACR. A redirect URL therefore looks like
            ' StrAddPageName?ACR=part4&MID=part1&SCR=part2&MPT=part3&SCRTYP=StrScrType, with
            ' &CHILD=YES added on a child page.
            Dim strMnuID As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Dim strScrPage As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            Dim strMptt As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            Dim strAcrnme As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            ' Every case below except V and P uses the same two-way pattern. In view mode the
            ' action is stored and the user is sent to the add page. Otherwise the action's
            ' handler runs on this page.
            Select Case Action
                Case "F"
                    ' The audit label differs per case (here "Draft"), but the user, screen, menu
                    ' value and formatted current date are the same for all.
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Draft")
                    End If

                    ' The view-mode test reads the tag before it is overwritten, so it sees the
                    ' mode the page was in when the button was clicked.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "F") 'CALLED variable is used by the child page tog et called from parent page
                        ' The tag is changed before the storage and session copies are taken, so
                        ' the add page receives the new action rather than "V".
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        ' Response.Redirect with False does not end the response. Execution
                        ' continues past End Select, so the two storage calls at the end of the
                        ' function run a second time after the redirect is issued.
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as the third argument, as Confirm does. Every other
                        ' case passes False.
                        FnChangeColValues("evOprtnTag", Action, True)

                        ProcDraftAction()
                    End If
                ' View has no redirect branch. It always sets the tag to "V" and reopens the main
                ' page here, which is the mode that the other cases test for.
                Case "V"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False)

                    ProcMainPgOpenAction()
                ' Delete follows the shared pattern. A "D" in the Session CALLED key tells the add
                ' page which action to take, and ProcDeleteAction handles the in-place case.
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Delete")
                    End If

                    ' Outside view mode the Delete handler runs here. Inside view mode the page
                    ' redirects and ProcDeleteAction is not called.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcDeleteAction()
                    End If
                ' Add follows the shared pattern. It stores "N" for the add page or calls
                ' ProcAddAction in place.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcAddAction()
                    End If
                ' Modify follows the shared pattern. It stores "M" for the add page or calls
                ' ProcEditAction in place.
                Case "M"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcEditAction()
                    End If
                ' Cancel is the one case whose outcome depends on both view mode and child status.
                ' Two of its three paths leave with Exit Function and skip the final storage
                ' calls.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Cancel")
                    End If

                    ' In view mode the tag, storage and session are updated first. A child page
                    ' then continues to the child handling below instead of redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        ' Exit Function skips the storage calls after the Select. They have
                        ' already run just above, so the add page still receives current data.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel never runs ProcCancelAction. It calls ProcBtnUp
                    ' whether or not the page was in view mode, and in view mode the tag is
                    ' already "Z" at this point.
                    If IsChildPage Then
                        ProcBtnUp()
                        ' The BtnTriggered session value is set after ProcBtnUp returns. Exit
                        ' Function then skips the final storage calls for this path.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode reaches the ordinary cancel
                        ' handler.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If
                ' Confirm follows the shared pattern. Like Draft, it passes True to
                ' FnChangeColValues in the in-place branch.
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)

                        ProcConfirmAction()
                    End If
                ' Approval follows the shared pattern. It stores "A" for the add page or calls
                ' ProcApprovalAction in place.
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                ' Reject follows the shared pattern. It stores "R" for the add page or calls
                ' ProcRejectAction in place.
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                ' Clear follows the shared pattern when the page is in view mode.
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' The in-place Clear branch does not call FnChangeColValues, so evOprtnTag
                        ' keeps the value it had before the click.
                        ProcClearAction()
                    End If
                ' Print does not test for view mode and never redirects. It always runs here,
                ' whatever mode the page is in.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Print")
                    End If
                    ' The tag is set to "P" only while ProcPrintAction runs, so the print handler
                    ' can see that a print is in progress.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' The tag is restored from the character saved at the start. For example, a
                    ' print from view mode goes "V" to "P" and back to "V". Only one character is
                    ' kept, so a longer tag such as "XN" would come back as "N".
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History follows the shared pattern. It stores "H" for the add page or calls
                ' ProcGetHistoryAction in place.
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "H") 'CALLED variable is used by the child page tog et called from parent page
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcGetHistoryAction()
                    End If
                ' GetDraft follows the shared pattern. It stores "G" for the add page or calls
                ' ProcGetDraftAction in place.
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised follows the shared pattern. It stores "U" for the add page or
                ' calls ProcGetUnauthorised in place.
                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)

                        ProcGetUnauthorised()
                    End If
                ' Execute follows the shared pattern in view mode. Its in-place branch sets and
                ' then restores the tag, the same way Print does.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrPage & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)

                        'Save or Update Entity Columns in Storage for Postback
                        AsgnEntColintoStorage()

                        'Copy Updated Datasetfields to Session
                        AsgnDsfldsintoSession()

                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcrnme & "&MID=" & strMnuID & "&SCR=" & strScrPage & "&MPT=" & strMptt & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' During ProcExecuteAction the tag reads "E".
                        ProcExecuteAction()
                        ' The tag goes back to the saved character, so after an in-place Execute
                        ' the page stays in its earlier mode. The later storage calls persist that
                        ' restored value, not "E".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If
            End Select

            'Save or Update Entity Columns in Storage for Postback
            AsgnEntColintoStorage()

            'Copy Updated Datasetfields to Session
            AsgnDsfldsintoSession()
        Catch
            ' The catch rethrows without change, so callers see the original exception and its
            ' stack trace. Any state already written to ViewState, Session or the tag before the
            ' failure stays in place.
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
