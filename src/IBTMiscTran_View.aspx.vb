' Dispatches a one-letter toolbar action for a view page: it writes a screen audit record, then
' either hands the action to a separate add page or runs the matching Proc* routine on this page.
' The choice rests on the operation tag read through FnRtnColValue("evOprtnTag"): when that tag is
' "V", most actions store the letter in Session under the screen id plus "CALLED", persist page
' state and redirect to StrAddPageName. Otherwise the tag is set to the new letter and the local
' routine runs. The prior tag letter is kept in ViewState so print and execute can put it back
' afterwards.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OM
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports TaxProcesses
Imports CP
Imports CPEnums
Imports CPFixedNodes
Imports System.Web.UI.HtmlControls
Imports TaxDB
Imports CommonTaxQueryFilters
Imports CPTable
Imports TTDataAccess.DBAccess
Imports TTDataAccess.DBExecuter
Imports System.Web
Imports TTDataAccess.CommonBO
Imports WELNONO
Imports System.Web.Services
Imports TTUtils.CommonUtils
Imports TTUtils.CultureInfo
Imports OM_FAS
Imports DAL_FAS
Imports TECH.Web.UI
Imports TECH.Web.UI.Controls

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page


#Region "Navigation of page"

    ''' <summary>
    ''' Action is one letter from F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E; any other letter
    ''' matches no Case, so only the state-saving calls at the end run. When blnFrmShowMsg is True,
    ''' every audit insert is skipped while the rest of the branch runs unchanged. Each audit call
    ''' passes Session("UNQID"), "Screen", Session("evUsrId"), the module id, today's date formatted
    ''' with Global_asax.DateFormat and a label per letter, such as "Modify" for M or
    ''' "GetUnauthorised" for U.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String,
                            Optional ByVal blnFrmShowMsg As Boolean = False)

        Try

            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Saves the last character of the tag before any branch changes it. P and E use this
            ' saved letter to restore the tag after they run. For example, with tag "M", a Print
            ' stores "M", sets the tag to "P", prints, then sets it back to "M".
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)

            Dim strAcrId As String
            Dim strPageId As String
            Dim strPageTyp As String
            Dim strMenuId As String

            ' All four values come from the HdnPageQryStrVal hidden field, so they reach the
            ' redirect URLs even after postbacks; they are read before the Select because every
            ' redirecting branch needs them.
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            strPageTyp = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
            strAcrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR)

            ' Branches fall into two patterns. Most test whether the tag is "V" and then either
            ' redirect or act in place. V and P never redirect, and Z has its own handling for
            ' child pages.
            Select Case Action


                ' The audit label for F is "Draft".
                Case "F"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' The tag is checked before FnChangeColValues replaces it. In view mode the
                    ' action is handed to the add page, and the letter saved under strPageId &
                    ' "CALLED" tells that page which action to carry out.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add on an existing key replaces its value, so only the most
                        ' recent letter for this screen id is kept.
                        Session.Add(strPageId & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Response.Redirect with False does not end the response, so after the
                            ' redirect execution continues to the state-saving calls after the
                            ' Select. The resulting URL looks like
                            ' StrAddPageName?ACR=a&MID=m&SCR=s&MPT=p&SCRTYP=t, and child pages add
                            ' &CHILD=YES.
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' F passes True as a third argument to FnChangeColValues, as C does; the
                        ' other in-place branches omit it.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' V never checks the current tag or redirects; it always sets the tag to "V" and
                ' reopens the main page here.
                Case "V"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                ' Delete follows the same view-mode hand-off. Outside view mode it sets the tag
                ' and calls ProcDeleteAction on this page.
                Case "D"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcDeleteAction()
                    End If

                ' Add works the same way, with ProcAddAction as the local path and "Add" as the
                ' audit label.
                Case "N"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If

                ' Modify works the same way, with ProcEditAction as the local path and "Modify" as
                ' the audit label.
                Case "M"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcEditAction()
                    End If
                ' Cancel differs from the others: on a child page the local path runs ProcBtnUp
                ' instead of ProcCancelAction, and it never redirects.
                Case "Z"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' In view mode the tag is set and state stored first. A non-child page then
                    ' redirects and leaves at once; a child page does not redirect and falls
                    ' through to the child check below.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Exit Function after this redirect skips the state-saving calls after the
                        ' Select, which already ran a few lines above.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' The child path leaves the tag unchanged unless the view-mode block above
                    ' already set it to "Z", and it never calls ProcCancelAction.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        ' Records that the up-button routine ran. Exit Function then returns
                        ' before the final AsgnEntColintoStorage and AsgnDsfldsintoSession calls.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()
                    End If

                ' Confirm follows the view-mode hand-off pattern and logs "Confirm" in the audit.
                Case "C"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' As with F, the True argument is passed before ProcConfirmAction runs.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Approval follows the same pattern, with ProcApprovalAction as the local path.
                Case "A"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()
                    End If

                ' Reject follows the same pattern, with ProcRejectAction as the local path.
                Case "R"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()
                    End If

                ' Clear redirects in view mode like the others.
                Case "L"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Unlike the other in-place paths, Clear does not change the tag before
                        ' ProcClearAction, so the tag keeps its previous value.
                        ProcClearAction()
                    End If

                ' Print never redirects and runs whatever the current mode is.
                Case "P"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' Puts back the letter saved at the top of the method, so after printing the
                    ' page stays in the mode it was in before.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                ' History follows the view-mode hand-off, with ProcGetHistoryAction as the local
                ' path.
                Case "H"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()
                    End If

                ' GetDraft follows the view-mode hand-off, with ProcGetDraftAction as the local
                ' path.
                Case "G"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetDraftAction()
                    End If
                ' GetUnauthorised follows the view-mode hand-off, with ProcGetUnauthorised as the
                ' local path.
                Case "U"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetUnauthorised()
                    End If

                ' Execute follows the view-mode hand-off. Its local path also restores the earlier
                ' tag afterwards, as Print does.
                Case "E"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strPageId & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType + "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName + "?ACR=" & strAcrId + "&MID=" & strMenuId & "&SCR=" & strPageId & "&MPT=" & strPageTyp & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcExecuteAction()
                        ' Restores the letter held in ViewState("PreTBAction"), so a run of E
                        ' leaves the tag as it was before the button was pressed.
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                    End If

            End Select

            ' Runs after every branch that reaches the end of the Select, including the
            ' redirecting ones, because those redirects do not stop execution. This saves any tag
            ' change or data loaded by the Proc* routine. Only the Z exits skip it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            Throw
        End Try

    End Function

#End Region

End Class
End Namespace
