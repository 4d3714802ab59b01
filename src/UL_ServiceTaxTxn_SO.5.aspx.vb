Imports WELNONO
Imports TTSelector.ClsSelector
Imports WELNONO.OM.TP
Imports DAL_FAS.DAL.TP
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Dispatches one toolbar action code. The codes handled are F, V, D, N, M, Z, C, A, R, L, P,
    ''' H, G, U and E. Any other code matches no case, but the current state is still stored by the
    ''' two calls after the Select. When blnFrmShowMsg is True, no case writes an audit row, so a
    ''' repeated call for the same click is not logged twice. The function never assigns a return
    ''' value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        'Retreive the evOprtnTag which decides Different Options availabel for User 
        Try

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            'This is for Exit Code Tool bar Dropdown button
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The four parts of HdnPageQryStrVal are read by position, 1 to 4. They go back out in
            ' the redirect query as MID, SCR, MPT and ACR, so the positions and the parameter
            ' names must stay paired.
            Dim strModuleId, strScreenId, strMainPgTabId, strAccesRight As String
            strModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId)
            strScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            strMainPgTabId = FnRetPageHdnVal(HdnPageQryStrVal.Value, MenuPath)
            strAccesRight = FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights)

            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit row is written before the view-mode check. It is therefore
                        ' logged whether this click redirects or runs the action here. The module
                        ' id passed is position 1, the same value as strModuleId.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' In view mode the action is not run on this page. The user is sent to
                    ' StrAddPageName carrying the chosen code. Every case except V, P and Z
                    ' follows this pattern.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "F")
                        ' The tag must be changed before AsgnEntColintoStorage, so the stored
                        ' state that the entry page reads already carries the new action and not
                        ' "V".
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        ' Only a child page adds CHILD=YES. Without it the entry page is opened as
                        ' a normal page rather than the modal callback page.
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else

                            ' The second argument False does not end the response. Execution
                            ' carries on to the storage calls after the Select, so the state is
                            ' stored a second time after the redirect is queued.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                         & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Only the F and C cases pass True as the third argument to
                        ' FnChangeColValues; every other case passes two arguments. Keep that
                        ' difference if these branches are merged.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action)
                    ' View never redirects; it always sets the tag to V and reopens the main page
                    ' here.
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                         & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        ' For Z the check is reversed. Only a non-child page is redirected. A
                        ' child page in view mode falls through to ProcBtnUp below, and the tag
                        ' has already been set to Z.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                            ' Exit Function skips the final AsgnEntColintoStorage and
                            ' AsgnDsfldsintoSession calls. That is harmless here only because both
                            ' were just called above.
                            Exit Function
                        End If
                    End If
                    ' On a child page, Cancel goes back through ProcBtnUp rather than
                    ' ProcCancelAction. Outside view mode the tag is left unchanged on this path.
                    If IsChildPage = True Then
                        'This ProcBtnUp will be executed when previous page configured as MasterPage
                        ProcBtnUp()
                        ' BtnTriggered is set after ProcBtnUp. Exit Function then skips the final
                        ' storage calls, so whatever ProcBtnUp leaves in place is not overwritten
                        ' here.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Clear is the only non-view branch that does not set the tag before
                        ' running its action, so evOprtnTag keeps its previous value.
                        ProcClearAction()
                    End If
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                    'When a viewmode screen opened and click on another button 
                    'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add
                    FnChangeColValues("evOprtnTag", Action)
                    ' Print never redirects, even in view mode. The tag is set to P only while
                    ' ProcPrintAction runs.
                    ProcPrintAction()
                    ' The tag is restored to PreTBAction, the last character of evOprtnTag
                    ' captured before any case changed it. For example, a tag of M becomes P for
                    ' printing and then M again. A view-mode screen likewise returns to V, so a
                    ' later click still takes the redirect path.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, MnuId), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'Whenever to paint screen with no ViewMode then evOprtnTag will be "V"
                        'When a viewmode screen opened and click on another button 
                        'For any other opearation than Query the ViewMode has to be changed to that operation and not to be set to add

                        Session.Add(strScreenId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()

                        AsgnDsfldsintoSession() 'Backup of Data Source Fields to Session
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) 'Redirect to ModelWindow Call back page
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAccesRight & "&MID=" & strModuleId _
                                          & "&SCR=" & strScreenId & "&MPT=" & strMainPgTabId & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Execute restores the previous tag the same way as Print. It does so only
                        ' on the non-view path, since the view path has redirected with the tag
                        ' set to E.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If
            End Select
            ' This runs after every case except the two Z exits. It also runs after a queued
            ' redirect, because the redirects do not end the response.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' A bare Throw rethrows the same exception with its stack trace intact. Errors
            ' therefore reach the caller unchanged, after any session or tag changes already made.
            Throw
        End Try
    End Function
End Class
End Namespace
