' Runs one toolbar action, given as a single letter, on this page. Each action records an audit
' entry and tracks the page's current operation in the evOprtnTag column value. While that tag is
' "V", most actions save the entity columns and dataset fields, note the requested letter in
' session under the screen name plus "CALLED", and redirect to StrAddPageName with the ACR, MID,
' SCR and MPT values taken from HdnPageQryStrVal. Otherwise the matching Proc... handler runs in
' place. Every path except the cancel jumps ends by writing storage and session again, so a
' redirected request still leaves current data for the target page.
Imports TS_GlobalFunCS
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports WELNONOFRW.FRW
Imports System.Convert
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient

Namespace WELNONO
Partial Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

#Region "Fuction for Toolbar Code"
    ''' <summary>
    ''' Action is one toolbar letter. When blnFrmShowMsg is True, every branch skips its audit
    ''' insert but otherwise behaves the same. A letter that no Case matches does nothing except the
    ''' closing storage calls after the Select.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Keeps the last character of the tag as it stood before this action, so the Execute
            ' branch can put it back afterwards. For example, a tag of "M" is saved as "M",
            ' becomes "E" while ProcExecuteAction runs, and then returns to "M".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' The hidden field's values are read by position: 1 to 4 become the unique id, screen
            ' name, MPT and ACR. They are passed unchanged into the redirect query string as MID,
            ' SCR, MPT and ACR.
            Dim strUNQID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Most cases share one shape: audit unless suppressed, then either hand off to the add
            ' page when the tag is "V", or set the tag and run the in-page handler. V, Z, L and P
            ' depart from that shape, as noted on each.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The audit row takes the session's unique id and user id, the hidden
                        ' field's first value, today's date formatted with Global_asax.DateFormat,
                        ' and the label for this action.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' Only the exact tag "V" triggers the hand-off. Any other tag takes the
                    ' in-page branch, even one whose last character, as saved in PreTBAction, is
                    ' V.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen name followed by CALLED, so for a screen name X
                        ' the add page can read XCALLED = "F" to learn which action was requested.
                        ' Session.Add replaces any earlier value under the same key.
                        Session.Add(strScrName & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        ' Tag, entity columns and dataset fields are all stored before
                        ' redirecting, so the next page receives the state with the new tag
                        ' already set.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Child pages add CHILD=YES to the query string; apart from that, the two
                        ' redirect URLs are identical.
                        If IsChildPage Then
                            ' Passing False lets the request keep running instead of ending here,
                            ' so control still reaches the storage calls after the Select.
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Draft passes True as the third argument to FnChangeColValues, as Confirm
                        ' does. The other in-page branches use the two-argument form.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' View has no hand-off check. It always sets the tag to V and reopens the main
                ' page, which puts the page back into the state that the other branches test for.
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
                    ' Delete, Add, Modify, Approval, Reject, History, GetDraft, GetUnauthorised
                    ' and Execute all follow the same hand-off pattern as Draft. They differ only
                    ' in the audit label and the handler called.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If
                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If
                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel differs from the rest. A non-child page in view mode redirects and then
                ' jumps straight to the end, skipping the closing storage calls.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' On a child page in view mode, the work above still happens (session key,
                        ' tag set to Z, storage). No redirect follows, and control falls through
                        ' to the child branch below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                            GoTo CoverAllBtns
                        End If
                    End If
                    ' On child pages, cancel calls ProcBtnUp and sets a BtnTriggered value of
                    ' BtnUp in session instead of calling ProcCancelAction. The jump again skips
                    ' the closing storage calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        GoTo CoverAllBtns
                    Else
                        ' Only non-child pages reach this line. The tag becomes Z before
                        ' ProcCancelAction runs, whether or not the view-mode block above already
                        ' set it.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ' Confirm runs in place only when the tag is not "V", with the same
                        ' three-argument tag change that Draft uses.
                        ProcConfirmAction()
                    End If
                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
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
                        Session.Add(strScrName & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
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
                        Session.Add(strScrName & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Clear in place leaves the tag untouched, so the page keeps its current
                        ' operation while ProcClearAction runs. Only the view-mode hand-off
                        ' changes the tag to L.
                        ProcClearAction()
                    End If
                ' Print only records its audit entry and sets the tag to P. It has no view-mode
                ' hand-off and calls no handler, so what happens next depends entirely on the
                ' closing storage calls.
                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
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
                        Session.Add(strScrName & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrName & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strUNQID & "&SCR=" & strScrName & "&MPT=" & strMPT, False)
                        End If
                    Else
                        ' Execute sets the tag to E only for the duration of ProcExecuteAction.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Execute is the only branch that restores the tag afterwards, using the
                        ' character saved in PreTBAction. The page therefore returns to the
                        ' operation it was in before execution.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))
                    End If
            End Select
            ' Runs after every branch except the cancel jumps, including after a redirect issued
            ' above. On the hand-off path the entity columns and dataset fields are therefore
            ' saved twice with the same tag.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Rethrows the original exception unchanged; nothing is logged or undone here, so
            ' earlier session writes or a queued redirect remain in place.
            Throw
        End Try
' Target of the cancel jumps. Arriving here through GoTo bypasses both the rest of the Select and
' the closing storage calls.
CoverAllBtns:
    End Function
#End Region

End Class
End Namespace
