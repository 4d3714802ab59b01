' Routes a toolbar action code on this transaction page to its handler, writes an audit entry for
' the action, and keeps the page's entity columns and dataset fields in session storage. The
' current operation tag, read through FnRtnColValue and changed through FnChangeColValues, decides
' the path. When the page is in view mode ("V"), most actions record the requested code in
' session, save state and redirect to the add page so the action runs there. In any other mode the
' matching Proc handler runs directly on this page. State passes between requests through
' ViewState, Session and the hidden query-string field.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add
    Inherits System.Web.UI.Page

#Region "FnToolBar Actions"

    ''' <summary>
    ''' Action is a one-letter toolbar code matched case-sensitively by the Select below. When
    ''' blnFrmShowMsg is True, every audit insert is skipped while the rest of the flow is
    ''' unchanged. An unknown code runs no handler, but the storage calls after the Select still
    ''' run. Exceptions are rethrown to the caller.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try

            Dim strTranNum As String
            Dim strMenuId As String
            Dim scraction As String
            Dim straction As String

            ' Right(...,1) keeps only the last character of the current tag. For example, a tag of
            ' "V" stores "V". The Print and Execute branches use this saved value to put the tag
            ' back after their temporary switch, and it survives postbacks through ViewState.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' The hidden field packs several values read by position: 1 gives strTranNum, 2
            ' strMenuId, 3 scraction and 4 straction. In the redirect URLs they go out as MID,
            ' SCR, MPT and ACR in that order, so ACR carries position 4 and MID carries position
            ' 1.
            strTranNum = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            scraction = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            straction = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Apart from "V" and "P", each branch follows the same pattern. It writes the audit
            ' entry, then checks for view mode. In view mode it hands the action over by redirect.
            ' Otherwise it sets the tag and calls the handler. Only the audit label, the third
            ' FnChangeColValues argument and the handler differ between branches.
            Select Case Action

                ' "F" uses the audit label "Draft" and hands off to ProcDraftAction.
                Case "F"

                    ' The audit call receives the session's unique id, the user id, the position-1
                    ' hidden value and today's date formatted with Global_asax.DateFormat.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If

                    ' The tag is read before FnChangeColValues overwrites it, so this test sees
                    ' the mode the page was in when the button was pressed.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The requested code is stored under a key built from the menu id. For
                        ' menu id "M1" and Draft, this gives key "M1CALLED" with value "F".
                        ' HttpSessionState.Add replaces any earlier value under that key.
                        Session.Add(strMenuId & "CALLED", "F")
                        ' "F" and "C" are the only branches that pass True as the third argument;
                        ' every other branch passes False.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and dataset fields are saved to storage before the
                        ' redirect, so the next page can read the current record state from
                        ' Session.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' The CHILD=YES parameter is appended only for a child page. Otherwise the
                        ' URL is the same.
                        If IsChildPage = True Then
                            ' Passing False to Response.Redirect does not end the response, so
                            ' execution continues past the Select and the two storage calls at the
                            ' bottom run again.
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, the tag is switched to the action before the handler
                        ' runs, so the handler sees the new mode.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no view-mode redirect. It always sets the tag to "V" and reopens the
                ' main page through ProcMainPgOpenAction.
                Case "V"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                ' Delete uses the audit label "Delete" and calls ProcDeleteAction outside view
                ' mode.
                Case "D"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Add uses the label "Add" and calls ProcAddAction outside view mode.
                Case "N"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                ' Modify uses the label "Modify" and calls ProcEditAction outside view mode.
                Case "M"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Cancel differs from the other branches. It redirects from view mode only on a
                ' non-child page, and on a child page it never calls ProcCancelAction.
                Case "Z"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' A child page in view mode does not redirect here. It keeps the "Z" tag
                        ' and the saved state, then falls through to ProcBtnUp below.
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                            ' Exit Function after the redirect skips the storage calls at the end,
                            ' because state was already saved just above.
                            Exit Function
                        End If
                    End If
                    ' A child page in any mode takes this path.
                    If (IsChildPage = True) Then
                        ProcBtnUp()
                        ' The session flag records that the cancel was handled by ProcBtnUp. The
                        ' Exit Function that follows also skips the final storage calls.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' The tag is set to "Z" here for a non-child page that is not in view
                        ' mode. A view-mode non-child page has already redirected and left.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                ' Confirm uses the label "Confirm", passes True to FnChangeColValues like Draft,
                ' and calls ProcConfirmAction.
                Case "C"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approval uses the label "Approval" and calls ProcApprovalAction outside view
                ' mode.
                Case "A"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' When lblfilename holds a name, fnrenamefile runs first. Approval then
                        ' always follows, so ProcApprovalAction runs after the rename whenever a
                        ' file is present.
                        If lblfilename.Text = "" Then
                            ProcApprovalAction()
                        Else
                            fnrenamefile()
                            ProcApprovalAction()
                        End If

                    End If

                ' Reject uses the label "Reject" and calls ProcRejectAction outside view mode.
                Case "R"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                ' Clear uses the label "Clear". Outside view mode it leaves the current tag
                ' unchanged.
                Case "L"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' This is the only non-view path that does not call FnChangeColValues
                        ' before its handler.
                        ProcClearAction()
                    End If

                ' Print never checks for view mode or redirects. It runs in whatever mode the page
                ' is in and then restores that mode.
                Case "P"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                        FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' The tag returns to the character saved at the top, so the page stays in its
                    ' earlier mode after printing. For example, starting in "M" gives "P" during
                    ' the print and "M" again afterwards.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                ' History uses the label "History" and calls ProcGetHistoryAction outside view
                ' mode.
                Case "H"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft uses the label "GetDraft" and calls ProcGetDraftAction outside view
                ' mode.
                Case "G"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                ' GetUnauthorised uses the label "GetUnauthorised" and calls ProcGetUnauthorised
                ' outside view mode.
                Case "U"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' Execute uses the label "Execute". Outside view mode it switches the tag only for
                ' the duration of ProcExecuteAction.
                Case "E"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), _
                                                     FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strMenuId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & straction & "&MID=" & strTranNum & "&SCR=" & strMenuId & "&MPT=" & scraction & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with Print, the saved previous tag is restored after execution. The
                        ' view-mode redirect path does not restore it and leaves the tag at "E".
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select

            ' Every branch that has not exited early saves entity columns and dataset fields here,
            ' so Session holds the state left by the handler that just ran.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' A bare Throw passes the exception on with its original stack trace, leaving error
            ' handling to the caller.
            Throw
        End Try

    End Function
#End Region

End Class
End Namespace
