' Handles the toolbar of a page, where each button sends a one-letter action code. When the
' current evOprtnTag value is "V", most actions record the requested code in session under the
' screen id plus "CALLED", set the tag, store the entity columns and dataset fields, and redirect
' to StrAddPageName with menu, screen, MPT and ACR values taken from HdnPageQryStrVal. From any
' other tag, the same action sets the tag and runs its matching Proc handler on this page. Nearly
' every path then stores the entity columns and dataset fields again after the Select. View,
' Print, Cancel and Clear each depart from this pattern.
Imports System.Web.UI
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

#Region "Functions"

#Region "FnToolbarAction"

    ''' <summary>
    ''' Routes one toolbar action code to its handler. Unless blnFrmShowMsg is True, it first writes
    ''' a screen audit row. Codes that match no Case skip the audit and every handler, but still
    ''' reach the storage calls after the Select. The function never assigns a return value.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then


            End If
            ' Saves the last character of the current tag before any branch changes it. Print and
            ' Execute read it back to restore the tag after their handler runs. For example, a tag
            ' of "M" is saved as "M", and only the final character of a longer tag is kept.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' The As String clause applies to all four names here, so each is a String.
            Dim strMenuId, strScrId, strMPT, strACR As String
            ' HdnPageQryStrVal carries the page's query values, and FnRetPageHdnVal is asked for
            ' positions 1 to 4. Each value goes back into the redirect URLs under the same key:
            ' MID, SCR, MPT and ACR.
            strMenuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            ' Each Case writes its own audit label ("Draft", "View", "Delete" and so on) before
            ' acting. The audit is skipped when the call comes from a message box.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The menu id is read again from position 1 of the hidden field rather
                        ' than taken from strMenuId. Today's date, formatted with
                        ' Global_asax.DateFormat, is logged with the user and the unique id held
                        ' in session.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' In view mode, pressing Draft does not draft in place. It switches to the add
                    ' page, which receives the chosen action through session.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add overwrites an existing key. If the screen id is "S1", the
                        ' key "S1CALLED" ends up holding "F" even if an earlier action left
                        ' another letter there.
                        Session.Add(strScrId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Both storage calls run before the redirect, so the values set here are
                        ' in place when the next page request starts.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the response.
                            ' Execution carries on to the storage calls after the Select. The
                            ' CHILD=YES parameter is added only when IsChildPage is True.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else

                        ' Only Draft and Confirm pass True as a third argument to
                        ' FnChangeColValues. Every other action uses the two-argument form.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no redirect branch. It always sets the tag and calls
                ' ProcMainPgOpenAction, whatever the current tag is.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()
                Case "D"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the Draft pattern. From view mode it redirects with "D"
                    ' stored in session, and otherwise it runs ProcDeleteAction here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    ' The same path runs for Add: redirect from view mode, otherwise set the tag
                    ' and call ProcAddAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify follows the same path; outside view mode it calls ProcEditAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel branches differently from the other codes and can leave without reaching
                ' the storage calls after the Select.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' From view mode on a top-level page, Cancel stores state, redirects and exits
                    ' at once. On a child page the tag has already been set to "Z" here, and
                    ' control falls through to the child-page branch below without redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If


                    End If
                    ' On a child page, Cancel calls ProcBtnUp instead of ProcCancelAction and
                    ' records "BtnUp" in Session("BtnTriggered"). Outside view mode the tag is
                    ' left as it was. Exit Function skips the storage calls at the end.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' This line runs only on a top-level page that is not in view mode.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If

                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    ' Confirm follows the Draft path: it redirects from view mode, otherwise it
                    ' sets the tag with the extra True argument and calls ProcConfirmAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If


                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else


                        ' The tag is set first, whichever approval path is taken.
                        FnChangeColValues("evOprtnTag", Action)
                        ' When lblfilename holds text, fnrenamefile runs before approval. When it
                        ' is empty, approval runs alone. ProcApprovalAction is called in both
                        ' cases.
                        If lblfilename.Text = "" Then
                            ProcApprovalAction()
                        Else
                            Call fnrenamefile()
                            ProcApprovalAction()
                        End If

                    End If
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    ' Reject follows the shared pattern; outside view mode it calls
                    ' ProcRejectAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    ' Clear redirects from view mode like the others, but its other branch does
                    ' not change the tag.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' ProcClearAction runs with evOprtnTag still holding the previous code.
                        ProcClearAction()
                    End If
                ' Print has no view-mode redirect and runs on this page from any tag.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' The tag is "P" only while ProcPrintAction runs. The next line puts back the
                    ' value saved in ViewState, so a print from "M" leaves the page in "M".
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    ' History follows the shared pattern; outside view mode it calls
                    ' ProcGetHistoryAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    ' Get Draft follows the shared pattern; outside view mode it calls
                    ' ProcGetDraftAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    ' Get Unauthorised follows the shared pattern; outside view mode it calls
                    ' ProcGetUnauthorised.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else

                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    ' Execute redirects from view mode like the others.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuId & "&SCR=" & strScrId & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else

                        ' Outside view mode, Execute sets the tag to "E" only for the length of
                        ' ProcExecuteAction. Afterwards the tag saved in ViewState is restored, as
                        ' Print does.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If
            End Select
            ' This runs after every branch except Cancel's two Exit Function paths. It also runs
            ' after a redirect, because the redirects do not end the response.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' A bare Throw rethrows the caught exception with its stack trace intact. Any failure
            ' in a handler or redirect reaches the caller without the storage calls running.
            Throw
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
