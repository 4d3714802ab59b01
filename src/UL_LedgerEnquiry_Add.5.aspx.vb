Imports TTDateWeb.TTDate
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports WELNONOFRW.FRW
Imports DAL_FAS.TTAuditDAL
Imports System.Data.SqlClient

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

#Region "Ativities & Functions of Toolbar"
    ''' <summary>
    ''' Function used for activities of toolbar
    ''' </summary>
    ''' <param name="Action">Activity to do</param>
    ''' <returns>Whether activity was done successfully or not</returns>
    ''' <remarks></remarks>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Runs one toolbar action code. Each branch writes an audit row first, unless
        ' blnFrmShowMsg is True, so a repeated call from the yes/no message path is not logged
        ' twice. In view mode ("V") most actions are not run here. The code is stored in session
        ' and the entry page is reopened instead. A code with no matching Case only updates
        ' PreTBAction and saves state again.
        Try
            'If the activity is already Performed from FnShowMsgYesNoToolbar function
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' This is saved before any branch changes evOprtnTag. Print and Execute restore the
            ' tag from this value after they run, so this line must stay ahead of the Select.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden value become MID, SCR, MPT and ACR in the redirect,
            ' e.g. StrAddPageName?ACR=(4)&MID=(1)&SCR=(2)&MPT=(3). Position 1 is also the key
            ' written to the audit trail.
            Dim strEnqUnqID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAccRouteKey As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Select Case Action
                Case "F" 'For Draft Option
                    If blnFrmShowMsg = False Then
                        ' Only the date part of Now is logged, in the application-wide date
                        ' format, so every action on the same day carries the same date value.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "F")
                        ' The tag is set to the requested action before storage is saved, so the
                        ' entry page opens in that mode rather than in view mode.
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            ' With False as the second argument the request keeps running.
                            ' Execution continues past this line and reaches the storage calls at
                            ' the end of the function a second time.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Draft and Confirm pass True as the third argument, Delete and Add pass
                        ' False, and the other actions leave it out.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View runs in place in every mode. It sets no session flag and never redirects.
                Case "V" 'For View option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                Case "D" 'For Delete option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                ' The audit label for "N" is "Add".
                Case "N" 'For New Option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M" 'For Modify Option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                Case "Z" 'For CANCEL Option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Cancel differs from the other actions. In view mode a page that is not a
                        ' child redirects and exits at once, so it skips the final storage calls.
                        ' A child page does not redirect; after saving state it falls through to
                        ' the child branch below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                            Exit Function
                        End If
                    End If
                    'If Page is opened as Multizone Child Page  
                    If IsChildPage Then
                        ' A multizone child page always takes this path, whether or not it was in
                        ' view mode. The function exits before the final storage calls.
                        ProcBtnUp()
                        ' Records in session that the BtnUp path was taken.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a page that is not a child reaches the cancel logic itself.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                Case "C"  'For CONFIRM option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Confirm passes True here, the same as Draft.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' The audit label for "A" is "Approval".
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then

                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the 
                        'page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the 
                        'page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the 
                        'page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Clear does not set evOprtnTag, so the tag keeps the value it had before
                        ' this call.
                        ProcClearAction()

                    End If


                ' Print has no view-mode redirect and runs in place from any mode.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' The tag is "P" only while ProcPrintAction runs. It is then restored from
                    ' PreTBAction, so Print never changes the screen's mode.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the 
                        'page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                ' The audit labels for "G" and "U" are "GetDraft" and "GetUnauthorised".
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrID & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrID & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E"  'For EXECUTE option
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    'Page is off off UI,So no need to run code of the activity is already performed from NO FnShowMsgYesNoToolbar function
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        'These session params are used when you are clicking on Activities button.if user Drafts the page,and again opens the page from Activities button,then he should see the action as 'Modify'
                        Session.Add(StrScrID & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Me.IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRouteKey & "&MID=" & strEnqUnqID & "&SCR=" & StrScrID & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Execute restores the previous tag the same way Print does, but only when
                        ' the page was not in view mode.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If
            End Select
            ' Runs on every path except the two Cancel exits. This includes the redirect paths
            ' above, because those redirects do not end the request.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace intact. The
            ' catch adds no handling of its own.
            Throw
        End Try
    End Function
#End Region

End Class

End Namespace
