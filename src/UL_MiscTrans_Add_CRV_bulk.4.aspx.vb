' Turns a one-letter toolbar action into a page operation. It writes an audit row unless
' blnFrmShowMsg is set. When the current operation tag is "V", it records the action in Session,
' sets the tag, saves page state and redirects to StrAddPageName. Otherwise it sets the tag and
' runs the matching Proc...Action handler on this page. Entity columns and dataset fields are
' saved again after the dispatch, so the next request or the redirect target sees the updated tag.
Imports TTSelector
Imports DAL_FAS.DAL_UtilityFrw
Imports System.Web.UI
Imports TTUtils
Imports VB = Microsoft.VisualBasic
Imports FAS_BS
Imports System.Web.UI.WebControls
Imports FAS_DAL
Imports TTDateWeb
Imports FAS_BS.ReportOpenClose
Imports WELNONO.UL_MiscTrans_Add_CRV_bulk_BS
Imports System.Web


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page







#Region "Page Action"

    ''' <summary>
    ''' Action is the toolbar letter matched in the Select below. When blnFrmShowMsg is True, every
    ''' audit call is skipped but the action still runs, so a caller can repeat an action without a
    ''' second audit row.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object

        Dim strmodid, strscr, strmenupath, strAcr As String

        Try
            'CHECK IF ACTION IS RETRIEVED FROM GETHISTORY GETDRAFT

            If (Not blnFrmShowMsg) And VB.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then


            End If


            ' Keeps the last character of the tag as it was before this action changes it. Print
            ' and Execute read it back to restore the tag afterwards. For example, a tag of "V" is
            ' saved as "V", becomes "P" while printing, and is set back to "V".
            Me.ViewState("PreTBAction") = VB.Right(FnRtnColValue("evOprtnTag"), 1)

            ' Positions 1 to 4 of the hidden query-string value are read here. Every redirect
            ' below rebuilds its query string from them as MID, SCR, MPT and ACR.
            strmodid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' strscr is also the prefix of the Session key that tells the target page which action
            ' called it.
            strscr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strmenupath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' A letter with no Case here changes nothing in this Select, but the state is still
            ' saved at the end.
            Select Case Action
                Case "F" 'Follow up  
                    If (Not blnFrmShowMsg) Then
                        ' Each audit row records the session id, "Screen", the user id, the module
                        ' id, today's date in Global_asax.DateFormat and an action label. Follow
                        ' up is logged with the label "Draft".
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' This view-mode test is repeated in most cases. From "V" the action is handed
                    ' to the add page, never run here. The tag is changed first so the saved state
                    ' carries the new letter.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen value plus "CALLED". For a screen value of "S1",
                        ' the key is "S1CALLED" and the value is "F". Session.Add replaces any
                        ' earlier value under that key.
                        Session.Add(strscr & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        ' Both saves must happen before the redirect, because the target page
                        ' loads its state from storage and Session rather than from this page.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            ' Passing False as endResponse lets execution continue, so the saves
                            ' after the Select also run on this request. Child pages get
                            ' "&CHILD=YES" added to the query string.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Outside view mode, the draft is processed in place. Follow up and
                        ' Confirm pass True as the third argument here, where most cases pass 0 or
                        ' False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View never redirects. It always sets the tag to "V" and reloads the main page,
                ' so later actions from this page take the redirect path.
                Case "V" 'View Records
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' Setting the tag before the handler lets ProcMainPgOpenAction and the final
                    ' saves see "V".
                    FnChangeColValues("evOprtnTag", Action, 0)
                    ProcMainPgOpenAction()
                Case "D" 'Delete records that has restricted view 
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the same view-mode handoff as Follow up, stored under the
                    ' letter "D".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Outside view mode the tag becomes "D" before ProcDeleteAction runs.
                        FnChangeColValues("evOprtnTag", Action, 0)
                        ProcDeleteAction()
                    End If
                Case "N" 'Add Records
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    ' Add from view mode sends the user to the add page with "N" recorded as the
                    ' calling action.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, 0)
                        ' Outside view mode, the add is handled on this page after the tag is set
                        ' to "N".
                        ProcAddAction()
                    End If
                Case "M" 'Modify Records
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If


                    ' Modify uses the same handoff, recording "M" for the target page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "M")

                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, 0)
                        ProcEditAction()
                    End If
                    
                ' Cancel differs from the other cases because it can leave the function early and
                ' skip the final saves.
                Case "Z" 'Cancel 
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    ' From view mode, the tag and state are saved here. Only a non-child page
                    ' redirects, and then it exits straight away.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' A child page in view mode does not redirect. It falls through to the
                        ' child handling below, with the tag already set to "Z".
                        If (Not IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                            ' The saves at the end would repeat work already done, so exiting here
                            ' is harmless to the stored state.
                            Exit Function
                        End If
                    End If

                    ' On a child page, cancel always goes through ProcBtnUp and marks the session
                    ' as "BtnUp". It then exits, so ProcCancelAction and the final saves do not
                    ' run. Outside view mode the tag is left unchanged.
                    If (IsChildPage) Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If

                    ' This point is reached only on a non-child page that was not in view mode.
                    FnChangeColValues("evOprtnTag", Action, 0)
                    ProcCancelAction()

                Case "C" 'Confirm
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                   

                    ' Confirm from view mode hands off with "C", like the other editing actions.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' In-place confirm passes True, the same as Follow up.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()

                    End If

                   
                Case "A" 'Approve
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                   

                    ' Approve from view mode hands off with "A".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' In-place approval sets the tag with False before ProcApprovalAction.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                Case "R" 'Reject
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                  
                      
                    ' Reject from view mode hands off with "R".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                Case "L" 'Clear
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If


                    ' Clear from view mode hands off with "L".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Unlike the other in-place branches, Clear does not change the tag, so
                        ' the earlier operation letter is kept and saved at the end.
                        ProcClearAction()
                    End If

                ' Print has no view-mode handoff. It always prints on this page.
                Case "P" 'Print 
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' The tag is "P" only while ProcPrintAction runs.
                    FnChangeColValues("evOprtnTag", Action, 0)
                    ProcPrintAction()
                    ' The saved tag is restored here, so the final saves never store "P". The page
                    ' stays in its earlier mode, such as "V", after printing.
                    FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), 0) 'return Back EVoperaiton to V even it is P so the value is not stored as P

                Case "H" 'print History 
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                   
                    ' History from view mode hands off with "H".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' In-place history sets the tag to "H" before loading the history.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                   

                Case "G" 'Get Draft
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    ' Get Draft from view mode hands off with "G".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' In-place draft retrieval sets the tag to "G" first.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                Case "U" 'Get unauthorised values
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                  

                    ' From view mode, the unauthorised-values action hands off with "U".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, 0)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' In-place retrieval sets the tag to "U" before ProcGetUnauthorised.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
               
                Case "E" 'EXECUTE
                    If (Not blnFrmShowMsg) Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                   
                    ' Execute from view mode hands off with "E".
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strscr & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If (IsChildPage) Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strmodid & "&SCR=" & strscr & "&MPT=" & strmenupath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' "E" is set only for the duration of ProcExecuteAction.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with Print, the earlier tag is restored afterwards, so the final
                        ' saves store the earlier mode and not "E".
                        FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), 0) 'return Back EVoperaiton to V even it is P so the value is not stored as P
                    End If

            End Select

            ' Runs after every case except the Cancel exits. It also runs after a redirect,
            ' because endResponse is False, and stores whatever tag the branch left.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' The exception is rethrown unchanged. No state is rolled back, so a failure partway
            ' through can leave the tag already changed.
            Throw
        End Try


    End Function
#End Region


End Class
End Namespace
