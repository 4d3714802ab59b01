' FnToolbarActions turns a one-letter toolbar code into a screen operation, using evOprtnTag in
' the page's column collection as the current mode. It first saves the mode in effect, then reads
' four routing values from HdnPageQryStrVal. Each branch writes an audit row unless blnFrmShowMsg
' is True. When the mode is "V", most branches store the requested code in Session, write the
' collection out and redirect to StrAddPageName; in other modes they set the tag and run the
' matching Proc handler. The collection is then copied back to storage and Session, and any
' exception is rethrown.
Imports System.Data.SqlClient
Imports TTUtils.CookieUtil

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Imports TTSelector
Imports System.Web.Configuration


Namespace WELNONO


    Partial Class UL_ReadyForEOD_Add
        Inherits System.Web.UI.Page

#Region "Procedures"


#Region "Page Methods"

        ''' <summary>
        ''' Action is the toolbar letter (F, V, D, N, M, Z, C, A, R, L, P, H, G, U or E). When
        ''' blnFrmShowMsg is True, the branches skip their audit call but otherwise behave the same.
        ''' </summary>
        Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                If Strings.Right(FnRtnColValue("evOprtnTag"), 1) = Action And blnFrmShowMsg = False Then


                End If

                ' Only the last character of the tag is kept, so a tag reading "VF" stores "F". It
                ' is captured before any branch changes the tag, so the P and E branches can put
                ' it back after their handlers run.
                ViewState("PreTBAction") = Strings.Right(FnRtnColValue("evOprtnTag"), 1)

                Dim selectedTab As String
                Dim PageMode As String
                Dim pageCode As String
                Dim functionTag As String

                ' HdnPageQryStrVal holds the routing values by position. Positions 1 to 4 become
                ' MID, SCR, MPT and ACR in the redirect URLs built below. Each audit call also
                ' uses position 1, read again.
                pageCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                functionTag = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                PageMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                selectedTab = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

                ' A letter with no Case below does nothing here and goes straight to the storage
                ' writes after the Select.
                Select Case Action
                    Case "F"
                        If blnFrmShowMsg = False Then
                            ' The audit row gets the session's UNQID and evUsrId, the page code,
                            ' and today's date formatted with Global_asax.DateFormat. The label
                            ' ("Draft" here) is what sets one branch's row apart from another.
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                        End If
                        ' In view mode the action is not carried out on this page. The letter is
                        ' stored under functionTag + "CALLED". For example, with functionTag "X1"
                        ' the key is "X1CALLED" and the value is "F".
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "F")
                            ' This passes Append:=False. Most other branches call
                            ' FnChangeColValues without that argument, so they use its default.
                            FnChangeColValues("evOprtnTag", Action, Append:=False)
                            ' Storage and Session are updated before the redirect is issued, so
                            ' the next request finds the collection's current values.
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                ' With False as the second argument, Response.Redirect does not
                                ' end the request. The code keeps running and reaches the storage
                                ' writes after the Select.
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            ' Outside view mode the tag is changed with True as the third argument
                            ' and the draft handler runs on this page. The C branch uses the same
                            ' True argument.
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcDraftAction()
                        End If
                    Case "V"

                        ' View has no view-mode redirect. It always resets the tag to "V" and
                        ' reopens the main page, whatever the current mode is.
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                        End If
                        FnChangeColValues("evOprtnTag", Action, Append:=False)
                        ProcMainPgOpenAction()

                    Case "D"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                        End If
                        ' Delete follows the same two-way pattern as Draft. In view mode it hands
                        ' off to the add page; otherwise ProcDeleteAction runs here.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "D")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcDeleteAction()
                        End If
                    Case "N"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                        End If
                        ' Add goes to the add page when the current mode is "V". Otherwise it sets
                        ' the tag and runs ProcAddAction on this page.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "N")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcAddAction()
                        End If

                    Case "M"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                        End If
                        ' Modify follows the same pattern: redirect from view mode, or set the tag
                        ' and run ProcEditAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "M")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcEditAction()

                        End If
                    ' Cancel differs from the other branches, because whether the page is a child
                    ' page decides the path.
                    Case "Z"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                        End If
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "Z")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = False Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                                Exit Function
                            End If
                        End If
                        ' A child page always reaches this step, whether or not the mode was "V".
                        ' It runs ProcBtnUp, records "BtnUp" in Session("BtnTriggered"), and
                        ' leaves before the closing storage writes.
                        If IsChildPage = True Then
                            ProcBtnUp()
                            Session("BtnTriggered") = "BtnUp"
                            Exit Function
                        Else
                            ' Only a page that is not a child and is not in view mode runs
                            ' ProcCancelAction, after the tag has been set to "Z".
                            FnChangeColValues("evOprtnTag", Action)
                            ProcCancelAction()
                        End If

                    Case "C"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                        End If
                        ' Confirm redirects from view mode. Otherwise it passes True as the third
                        ' argument, like Draft, before calling ProcConfirmAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "C")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action, True)
                            ProcConfirmAction()

                        End If
                    Case "A"

                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                        End If
                        ' Approval uses the same pattern: redirect from view mode, or set the tag
                        ' and run ProcApprovalAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "A")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcApprovalAction()
                        End If
                    Case "R"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")

                        End If


                        ' Reject does the same, running ProcRejectAction outside view mode.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "R")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If

                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcRejectAction()

                        End If
                    Case "L"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                        End If
                        ' Clear redirects from view mode like the others.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "L")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            ' Unlike the other handlers, Clear runs without changing evOprtnTag,
                            ' so the mode stays as it was.
                            ProcClearAction()

                        End If
                    Case "P"


                        ' Print never redirects, even in view mode.
                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                        End If
                        FnChangeColValues("evOprtnTag", Action, Append:=False)
                        ProcPrintAction()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), Append:=False)

                    Case "H"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                        End If
                        ' History redirects from view mode. Otherwise it sets the tag and calls
                        ' ProcGetHistoryAction.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "H")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetHistoryAction()
                        End If
                    Case "G"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If
                        ' GetDraft follows the same pattern and calls ProcGetDraftAction outside
                        ' view mode.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "G")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetDraftAction()
                        End If
                    Case "U"

                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If
                        ' GetUnauthorised also follows it and calls ProcGetUnauthorised outside
                        ' view mode.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "U")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", Action)
                            ProcGetUnauthorised()

                        End If
                    Case "E"


                        If blnFrmShowMsg = False Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                        End If
                        ' Execute redirects from view mode like the others.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(functionTag + "CALLED", "E")
                            FnChangeColValues("evOprtnTag", Action)
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage = True Then
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode + "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName + "?ACR=" + selectedTab + "&MID=" + pageCode + "&SCR=" + functionTag + "&MPT=" + PageMode, False)
                            End If
                        Else
                            ' Outside view mode the tag becomes "E" while ProcExecuteAction runs.
                            ' It is then restored from ViewState("PreTBAction"), as in Print, so
                            ' the page keeps the mode it had before.
                            FnChangeColValues("evOprtnTag", Action)

                            ProcExecuteAction()
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), Append:=False)

                        End If
                End Select


                'Assgn the Values from Collection back to Storage
                AsgnEntColintoStorage()
                ' Every path that does not use Exit Function ends here. That includes the redirect
                ' paths, because they pass False to Response.Redirect. So the collection is copied
                ' to storage and Session once more after the branch's changes.
                AsgnDsfldsintoSession()
            Catch
                ' The exception is rethrown without being handled, so the caller sees the original
                ' error.
                Throw
            End Try
        End Function


#End Region


#End Region
    End Class
End Namespace
