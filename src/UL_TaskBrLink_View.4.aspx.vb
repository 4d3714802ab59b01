' Dispatches a single-letter toolbar action for this page, either by handing it off to the add
' page through a redirect or by running the matching in-page Proc handler. FnToolbarActions first
' reads the current evOprtnTag. Unless blnFrmShowMsg is set, it writes an audit entry labelled for
' the action. When the tag is "V", it records the action in session under a key built from the
' screen id, then redirects with the menu, screen, path and access values taken from
' HdnPageQryStrVal. Otherwise it updates evOprtnTag and calls the handler. Except for the two
' early exits in the "Z" branch, every normal path ends by calling AsgnEntColintoStorage and
' AsgnDsfldsintoSession.
Imports System.Data.SqlClient
Imports TTDBCom.DBCom
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTUtils.CultureInfo
Imports TTUtils.WebUIcalendar
Imports TTSession.Session
Imports ComFunctions.ComFunctions
Imports OM_FAS
Imports System.Web.Script.Services
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports ComFunctions
Imports System.Web.UI.WebControls.WebControl

Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region "Function to perform page level actions"
    ''' <summary>
    ''' Action is one of F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E. Any other code matches no
    ''' Case, so only the ViewState write and the final storage calls run. When blnFrmShowMsg is
    ''' True, no audit row is written for any action. No return value is assigned, so callers
    ''' receive Nothing.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' This saves the last character of evOprtnTag before any branch changes it. Only the
            ' "E" branch reads it back, to restore the tag after ProcExecuteAction. If the tag is
            ' "V" on entry, PreTBAction becomes "V".
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            Dim strMnuId As String
            Dim strScrId As String
            Dim strMnuPath As String
            Dim strAcr As String

            ' The four values from HdnPageQryStrVal become the MID, SCR, MPT and ACR parameters of
            ' every redirect below. strScrId also prefixes the session key that tells the add page
            ' which action called it. For example, screen id S1 with action "M" stores "M" under
            ' "S1CALLED".
            strMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' Most branches follow one pattern. If the tag is "V", the code stores the action,
            ' sets the tag, saves state and redirects. Otherwise it sets the tag and calls the
            ' in-page handler.
            Select Case Action
                Case "F"
                    If blnFrmShowMsg = False Then
                        ' The first id argument is the same MID value held in strMnuId. The date
                        ' is today's date formatted with Global_asax.DateFormat. The final string
                        ' labels the action in the audit trail.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A "V" tag means the page is in view mode, so the action is handed to
                    ' StrAddPageName instead of being processed here.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' State is saved before the redirect so the target page can pick it up.
                        ' The same two calls run again at the end of the function, because
                        ' Redirect with False does not end the current request.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' For child pages, "&CHILD=YES" is appended to the query string. For
                        ' example, ACR=a, MID=1, SCR=S1, MPT=p produces
                        ' "?ACR=a&MID=1&SCR=S1&MPT=p&CHILD=YES".
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' "F" and "C" pass True as the third argument of FnChangeColValues in
                        ' their non-view branch. All other branches pass False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    ' "V" has no redirect path. It always sets the tag to "V" and calls
                    ' ProcMainPgOpenAction.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                Case "D"

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Like "F", the "D", "N", "M", "A", "R", "H", "G" and "U" branches differ only
                    ' in the audit label, the session action letter and the handler called.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                Case "N"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                Case "M"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                Case "Z"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' "Z" breaks the common pattern. A non-child page in view mode redirects and
                    ' leaves at once, skipping the final storage calls. A child page in view mode
                    ' still stores the action and saves state, but then falls through to ProcBtnUp
                    ' below instead of redirecting.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                            Exit Function
                        End If
                    End If
                    ' Every child page reaches this point, whatever its tag. ProcBtnUp runs, and
                    ' Session("BtnTriggered") is set to "BtnUp". Exit Function then skips the
                    ' storage calls at the end of the method.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' This branch runs only for a non-child page whose tag was not "V", or a
                        ' non-child page that came through the view-mode block without returning.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' For "C", the tag is updated with True before ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If

                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If

                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' "L" calls ProcClearAction without changing evOprtnTag first, so the tag
                        ' keeps its previous value unless the handler changes it.
                        ProcClearAction()
                    End If

                Case "P"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    ' "P" only records the audit entry and sets the tag to "P". It calls no
                    ' handler and has no redirect path.
                    FnChangeColValues("evOprtnTag", Action, False)

                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If

                ' "E" sets the tag to "E" only for the duration of ProcExecuteAction.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' This restores the single character saved in PreTBAction at the start.
                        ' For example, a tag of "M" becomes "E" during execution and then "M"
                        ' again.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    End If

            End Select

            ' These calls run after every branch that reaches the end of the method, including the
            ' redirect branches, because Redirect with False lets the method continue.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' The exception is rethrown unchanged with its original stack trace, so the caller
            ' sees the original exception.
            Throw
        End Try
    End Function

#End Region
End Class
End Namespace
