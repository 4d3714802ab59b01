' Routes a one-letter toolbar action to its handler on the page, writing an audit entry first and
' then either redirecting to the page named by StrAddPageName or running the matching Proc routine
' in place. The current evOprtnTag value, read through FnRtnColValue, decides which. When it is
' "V", the action letter is put in Session under the screen name plus "CALLED", and the browser is
' sent to the add page with query values taken from the hidden field HdnPageQryStrVal. Otherwise
' the tag is passed to FnChangeColValues and the Proc routine runs. Nearly every path ends with
' AsgnEntColintoStorage and AsgnDsfldsintoSession, so both run after the tag change for that
' action.
Imports System.Type
Imports System.Data.OleDb
Imports DorvitecFAS
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports WELNONOFRW
Imports Type = System.Type
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page


#Region "FnToolbarActions"
#Region "Purpose"
    ' To do toolbar Actions
#End Region
#Region "Amendment Log"
    'Date		ChangeID	Developer	Change Description
    '
#End Region
    ''' <summary>
    ''' Action is the one-letter toolbar code. Passing blnFrmShowMsg as True skips only the audit
    ''' call in each case, and the routing still happens. A letter not matched by the Select changes
    ''' nothing except PreTBAction and goes straight to the two closing storage calls.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            Dim StrMenuID As String
            Dim StrACR As String
            Dim StrScreenName As String
            Dim StrMPT As String

            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Saved before any case changes the tag, so P and E can put it back afterwards. Only
            ' the last character is kept: if the tag ends in "M", "M" is stored and later
            ' restored.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            ' Positions 1 to 4 of the hidden field value become the MID, SCR, MPT and ACR query
            ' parameters of every redirect below. Position 1 is also read again directly in each
            ' audit call.
            StrMenuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScreenName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Each branch follows one of three shapes: redirect when the tag is "V", act in place
            ' otherwise, or (V and P) act in place in any mode.
            Select Case Action
                Case "F"
                    ' Each case logs its own label, here "Draft", with the session's UNQID and
                    ' evUsrId and today's date formatted by Global_asax.DateFormat.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Draft")
                    End If
                    ' In view mode the action is not carried out here; it is recorded and handed
                    ' to the add page.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is built from the screen name, so screen "ABC" gets "ABCCALLED"
                        ' = "F". Session.Add replaces any earlier value under that key, so only
                        ' the latest request is kept.
                        Session.Add(StrScreenName + "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Both calls come after the tag change and before the redirect, so what
                        ' they store already carries the new action letter.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Because endResponse is False, the redirect does not end this method.
                            ' Control continues past End Select, and the two storage calls run a
                            ' second time. An example URL is
                            ' Page.aspx?ACR=a&MID=m&SCR=s&MPT=p&SCRTYP=t&CHILD=YES; the non-child
                            ' form below only lacks the CHILD part.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' F and C pass True as the third argument; every other case that calls
                        ' FnChangeColValues passes False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' V has no view-mode check: it always sets the tag and runs ProcMainPgOpenAction,
                ' with no redirect.
                Case "V"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                ' Same view-mode redirect pattern as F, with the delete routine as the in-place
                ' path.
                Case "D" 'ONLY FOR FORWARD VERIFICATION
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Delete")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                ' Same pattern again. Outside view mode the tag becomes "N" before ProcAddAction
                ' runs.
                Case "N" 'ONLY FOR FORWARD VERIFICATION
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                ' Same pattern. Outside view mode the tag becomes "M" before ProcEditAction runs.
                Case "M" 'ONLY FOR FORWARD VERIFICATION
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Modify")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If
                ' Z differs from the other cases in three ways: child pages are handled
                ' separately, two paths leave early, and a child page never reaches
                ' ProcCancelAction.
                Case "Z" 'ONLY FOR BACK VERIFICATION

                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Cancel")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Only a non-child page in view mode redirects here, then leaves at once
                        ' and skips the closing storage calls. A child page in view mode still
                        ' stores the "Z" request, then falls through to the block below.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' Every child page ends here whatever its tag. ProcBtnUp runs, "BtnUp" is
                    ' recorded in Session, and Exit Function again skips the closing storage
                    ' calls.
                    If IsChildPage Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    End If
                    ' Reached only by a non-child page whose tag was not "V".
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcCancelAction()
                ' Confirm uses the same view-mode redirect as the other cases. Its in-place path
                ' passes True to FnChangeColValues, matching F.
                Case "C"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If
                ' Same pattern. Outside view mode the tag becomes "A" before ProcApprovalAction
                ' runs.
                Case "A" 'ONLY FOR FORWARD VERIFICATION
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                ' Same pattern. Outside view mode the tag becomes "R" before ProcRejectAction
                ' runs.
                Case "R"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                ' The view-mode path sets the tag to "L" like the other cases.
                Case "L"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' On this path no new tag is passed before ProcClearAction, so the tag
                        ' keeps its previous value through the closing storage calls.
                        ProcClearAction()
                    End If
                ' Print has no view-mode check and never redirects. It runs in place from any
                ' mode.
                Case "P" 'ONLY FOR FORWARD VERIFICATION
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Print")
                    End If
                    ' The tag reads "P" only while ProcPrintAction runs.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' Puts back the letter saved in PreTBAction. For example, printing from a tag
                    ' ending in "M" leaves the tag as "M", so the closing storage calls see the
                    ' prior mode rather than "P".
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)

                ' History, GetDraft and GetUnauthorised below use the standard pattern: redirect
                ' in view mode, otherwise set the tag and run the matching routine.
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                Case "G"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                ' The audit label here is "GetUnauthorised", and the in-place routine is
                ' ProcGetUnauthorised.
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                ' Execute uses the standard redirect in view mode. Only its in-place path restores
                ' the saved letter afterwards.
                Case "E"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format((Now.Date), Global_asax.DateFormat), "Execute")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenName + "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrACR & "&MID=" & StrMenuID & "&SCR=" & StrScreenName & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with print, the tag goes back to the letter saved before this call.
                        ' In view mode no restore happens, so the tag stays "E" through the
                        ' redirect and the closing storage calls.
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    End If
            End Select
            ' Runs for every action except the Z paths that exit early. After any redirect above
            ' it runs a second time, following the calls made in that branch.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' Rethrows the original exception unchanged, keeping its stack trace. The Try block
            ' adds no handling of its own.
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
