' Routes one toolbar action letter on this page to its handler, or to a fresh load of the add
' page. FnToolbarActions reads four values from the hidden query-string field and writes an audit
' row unless blnFrmShowMsg is set. When the stored operation tag is "V", it records the action in
' session under the screen value plus "CALLED", saves state and redirects with those four values.
' Otherwise it sets the tag and calls the matching Proc handler. Entity columns and dataset fields
' are saved to storage and session at the end, except on the cancel exits that leave early.
#Region " Imports "
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDataAccess
Imports TTSelector
Imports WELNONO.UI
Imports TTUserProcessFrw
Imports RKLib.ExportData
Imports TTLogging.BuildDAL
Imports System.Web.HttpServerUtility
Imports TTLogging
Imports System.Web.HttpApplication
Imports TTLeadPA.DAL
Imports System.Data.Common
Imports TTExploreNet.UI.V5
Imports WELNONOFRW.FRW
Imports System.Web.HttpRequest
Imports System.Web.UI.ControlDesigner

Imports TTExceptionHandler
Imports System.Data.SqlTypes
Imports TTDatabaseInfra.Db_Map
Imports Ionic.Zip
Imports System.Xml.Serialization

Imports OM_FAS.OM
Imports DAL_FAS

#End Region


Namespace WELNONO
    Partial Class UL_BrTaskPrmLink_Add
        Inherits System.Web.UI.Page


        ''' <summary>
        ''' Action is a one-letter code matched by the Select below; an unmatched letter skips every
        ''' branch and only re-saves state. blnFrmShowMsg set to True suppresses only the audit
        ''' calls, so a repeat call made after a message does not log the action twice.
        ''' </summary>
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                If Not blnFrmShowMsg And Strings.Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                End If
                ' Keeps the last character of the tag as it stood before this action, taken before
                ' any branch changes it. The "E" branch reads it back to restore the tag after
                ' executing.
                ViewState("PreTBAction") = Strings.Right(FnRtnColValue("evOprtnTag"), 1)

                ' The four values read below come from fixed positions 1 to 4 of the hidden field.
                ' They go into every redirect URL as MID, SCR, MPT and ACR; position 1 also goes
                ' to each audit call.
                Dim strModuleValue, strScreenValue, strMenuPathValue, strACRStr As String

                strModuleValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                strScreenValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                strMenuPathValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                strACRStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                ' Most branches share one shape: an optional audit row, then a split on whether
                ' the current tag is "V". "P" only sets the tag, and "V" always reloads in place
                ' without redirecting.
                Select Case Action
                    Case "F"
                        If Not blnFrmShowMsg Then
                            ' Each audit row carries session UNQID, the user id from session, the
                            ' module value and today's date without time, formatted with the
                            ' application's date format; only the final label differs between
                            ' branches.
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        End If

                        'Next / Previous Scenario
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "F")
                            ' The tag must change before the storage calls on the next two lines,
                            ' so the redirected page reads the new action rather than "V".
                            FnChangeColValues("evOprtnTag", Action)
                            ' Storage is saved before redirecting because the redirected page
                            ' loads its state from there.
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            ' Here, as in the "C" branch, FnChangeColValues gets a third argument
                            ' of True, which the other branches do not pass.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ' Reached only when the tag is not "V", so the draft is handled on
                            ' this page without a reload.
                            ProcDraftAction()
                        End If
                    Case "V"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        End If
                        ' View never redirects, whatever the previous tag was; it sets the tag to
                        ' "V" and reopens the main page contents through ProcMainPgOpenAction.
                        FnChangeColValues("evOprtnTag", Action)
                        ' After this returns, the tag stays "V", so the next toolbar action on
                        ' most buttons takes the redirect path.
                        ProcMainPgOpenAction()
                    Case "D"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        End If

                        'Next / Previous Scenario
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "D")
                            ' Same redirect sequence as the draft branch, with "D" stored under
                            ' the screen key so the target page knows a delete was requested.
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            ' From a non-"V" tag, delete is handled in place; the tag is set first
                            ' so ProcDeleteAction and the final save see "D".
                            FnChangeColValues("evOprtnTag", Action)
                            ProcDeleteAction()
                        End If
                    Case "N"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        End If

                        'Next / Previous Scenario
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "N")
                            ' Add from view mode reloads the add page with "N" stored under the
                            ' screen key; Session.Add overwrites any earlier value for that key.
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcAddAction()
                        End If
                    Case "M"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        End If

                        'Next / Previous Scenario
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "M")
                            ' Modify follows the same redirect sequence with "M"; the tag written
                            ' here is what the reloaded page reads back from storage.
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcEditAction()
                        End If
                    Case "Z"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        End If

                        ' Cancel differs from the other branches: from view mode on a child page
                        ' it does not redirect, and falls through to the child-page check below
                        ' after saving state.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "Z")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            ' Only a non-child page redirects here; a child page stays and is
                            ' closed by the block that follows.
                            If IsChildPage <> True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                                Exit Try
                            End If
                        End If
                        ' Reached from view mode on a child page, or from any other tag. Example:
                        ' tag "M" on a child page goes straight here, leaving the tag at "M", and
                        ' "Z" is never written.
                        If IsChildPage Then
                            ' The child page runs ProcBtnUp and sets BtnTriggered to "BtnUp" in
                            ' session, then Exit Try skips the final saves, so storage keeps
                            ' whatever it held before this cancel.
                            ProcBtnUp()
                            Session("BtnTriggered") = "BtnUp"
                            Exit Try
                        Else
                            ' Cancel on a main page that is not in view mode sets the tag to "Z"
                            ' before ProcCancelAction, and the final saves then run.
                            FnChangeColValues("evOprtnTag", Action)
                            ProcCancelAction()
                        End If
                    Case "C"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        End If

                        ' Confirm from view mode redirects with "C" stored under the screen key,
                        ' as the other branches do.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "C")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            ' Confirm also passes True as the third argument, matching the draft
                            ' branch.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcConfirmAction()
                        End If
                    Case "A"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        End If

                        ' Approval from view mode redirects with "A"; otherwise the tag is set to
                        ' "A" before ProcApprovalAction runs.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "A")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcApprovalAction()
                        End If
                    Case "R"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                        End If

                        ' Reject from view mode redirects with "R"; otherwise the tag is set to
                        ' "R" before ProcRejectAction runs.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "R")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcRejectAction()
                        End If
                    Case "L"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        End If

                        ' Clear from view mode sets the tag to "L" and redirects like the other
                        ' branches.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "L")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            ' Unlike every other in-place branch, clear does not change the tag
                            ' first, so ProcClearAction and the final save keep the previous tag.
                            ' Example: with tag "M", clearing leaves "M".
                            ProcClearAction()
                        End If
                    Case "P"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        End If

                        ' Print only records the audit row and sets the tag to "P"; it has no "V"
                        ' check, no redirect and no handler call.
                        FnChangeColValues("evOprtnTag", Action)
                    Case "H"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        End If

                        ' History from view mode redirects with "H"; otherwise the tag is set to
                        ' "H" before ProcGetHistoryAction runs.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "H")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetHistoryAction()
                        End If
                    Case "G"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If

                        ' Get-draft from view mode redirects with "G"; otherwise the tag is set to
                        ' "G" before ProcGetDraftAction runs.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "G")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetDraftAction()
                        End If
                    Case "U"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If

                        ' Get-unauthorised from view mode redirects with "U"; otherwise the tag is
                        ' set to "U" before ProcGetUnauthorised runs.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "U")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetUnauthorised()
                        End If
                    Case "E"
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        End If

                        ' Execute from view mode redirects with "E" like the others; only the
                        ' in-place path below restores the earlier tag.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            'Handling Child Screen Closing
                            Session.Add(strScreenValue & "CALLED", "E")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue & "&CHILD=" & "YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & strACRStr & "&MID=" & strModuleValue & "&SCR=" & strScreenValue & "&MPT=" & strMenuPathValue, False)
                            End If
                        Else
                            ' The tag is "E" only while ProcExecuteAction runs, so that handler
                            ' can see execute is in progress.
                            FnChangeColValues("evOprtnTag", Action)
                            ProcExecuteAction()
                            FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                        End If
                End Select
                ' Runs after every branch that does not leave with Exit Try, including those that
                ' redirected with endResponse False. State is therefore saved twice on those
                ' paths, and both saves write the same values.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()

            Catch
                ' Any exception from the audit, redirect or handler calls goes back to the caller
                ' with its original stack trace, and the final saves are skipped.
                Throw
            End Try

        End Function

    End Class


End Namespace
