' Runs one toolbar action per call, chosen by a single-letter code. Each action first writes a
' screen audit record unless the caller suppresses it. It then looks at the operation tag stored
' under evOprtnTag. When that tag is "V", most actions record the request in session, save entity
' columns and dataset fields, and redirect to StrAddPageName, carrying four values read from
' HdnPageQryStrVal. Otherwise they switch the tag and run the matching Proc handler on this page.
' The last character of the tag on entry is kept in ViewState so that Print and Execute can put it
' back after their handlers, and storage and session are written once more after the Select on
' every path except the early exits in the Cancel case.
Imports System.Data.SqlClient
Imports System.Web
Imports TTUtils.CommonUtils
Imports System.Data.OleDb
Imports OM_FAS
Imports OM_FAS.OMCommon
Imports System.Web.MessageBox
Namespace WELNONO
Partial Public Class UL_MiscTrans_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Action is matched letter by letter in the Select below. When blnFrmShowMsg is True, only the
    ''' audit insert at the top of each case is skipped; tag changes, redirects and handler calls
    ''' run exactly as they do when it is False.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            'Functions Included here:
            'FnToolbarActions: This is the common function Called for Toolbar Events


            'Else change values & do normal tasks
            If Not blnFrmShowMsg And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then

            End If

            ' This is captured before any case changes the tag, so it holds the mode the page was
            ' in when the action arrived. Right(...,1) keeps only the last character; a tag of "V"
            ' stores "V", which Print and Execute later write back.
            ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' These are positions 1 to 4 of the hidden field. Every redirect below reuses them
            ' unchanged as MID, SCR, MPT and ACR, in that order of assignment.
            Dim StrMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMasterPage As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrTabCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Most cases share one shape: audit unless suppressed, then either redirect from view
            ' mode or set the tag and call the local handler. A letter with no case skips straight
            ' to the storage calls after the Select and leaves the tag as it was.
            Select Case Action

                Case "F"

                    If Not blnFrmShowMsg Then
                        ' The screen argument here is position 1 of the hidden field, the same
                        ' value as StrMID. The date is today formatted with
                        ' Global_asax.DateFormat, and the last argument labels the action; each
                        ' case passes its own label.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' Only view mode takes the redirect path. Any other tag runs the handler on
                    ' this page instead.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The key is the screen id followed by CALLED. For a screen id of S100 and
                        ' action F, the key is S100CALLED and it holds F.
                        Session.Add(StrScreenID & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action)

                        ' The values are saved after the tag is changed, so storage and session
                        ' already hold the new tag when the request moves to the add page.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' The only difference between the two redirects is CHILD=YES, added when
                        ' IsChildPage is True.
                        If IsChildPage = True Then
                            ' Because False is passed, the response is not ended. Execution
                            ' carries on to the storage calls after the Select, which run a second
                            ' time.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
               "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
               "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, Draft sets the tag to F with True as the third
                        ' argument, as Confirm does, and runs its handler without leaving the
                        ' page.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View has no redirect branch. It always sets the tag to V and runs the main page
                ' open handler, which puts the page into the mode the other cases test for.
                Case "V"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action)
                    ProcMainPgOpenAction()

                Case "D"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    ' Delete follows the shared shape, with its own audit label and handler.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
               "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
             "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        ' Delete, Modify, GetDraft, GetUnauthorised and Execute pass False as the
                        ' third argument. Draft and Confirm pass True, and the remaining calls
                        ' omit it.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                Case "N"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If


                    ' From view mode, Add stores N under the CALLED key and redirects. Otherwise
                    ' it sets the tag to N and calls ProcAddAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
           "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
         "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcAddAction()
                    End If


                Case "M"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    ' Modify uses the same pattern; its local branch calls ProcEditAction rather
                    ' than a handler named after the letter.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
             "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
          "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Both exits in Cancel leave the function before the storage calls after the
                ' Select, so their saving must happen inside this case.
                Case "Z"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    ' From view mode, the tag and stored values are updated first. A non-child
                    ' page then redirects and exits, while a child page continues to the child
                    ' branch below with the tag already set to Z.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "Z")

                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If Not IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
         "&SCRTYP=" & StrScrType, False)
                            ' Exiting here skips the trailing storage calls, which have already
                            ' run just above.
                            Exit Function
                        End If
                    End If

                    ' Child pages never reach ProcCancelAction. They call ProcBtnUp, set
                    ' Session("BtnTriggered") to BtnUp and exit. A child page that was not in view
                    ' mode keeps its tag unchanged.
                    If IsChildPage = True Then

                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Only a non-child page outside view mode gets here. It sets the tag to Z,
                        ' runs the cancel handler and then falls through to the storage calls.
                        FnChangeColValues("evOprtnTag", Action)
                        ProcCancelAction()


                    End If

                Case "C"


                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    ' Confirm, Approval, Reject and History below differ from Draft only in their
                    ' audit label, their handler and how they call FnChangeColValues.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
          "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
       "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
                                "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
                                     "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcApprovalAction()

                    End If

                Case "R"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
                                            "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
                                            "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcRejectAction()

                    End If

                Case "L"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "L")

                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
           "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
         "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        ' Outside view mode, Clear leaves the tag as it was and only runs its
                        ' handler. Among the cases that check for view mode, it is the only local
                        ' branch without a FnChangeColValues call.
                        ProcClearAction()
                    End If

                ' Print has no view-mode check and never redirects. The tag is P only while
                ' ProcPrintAction runs.
                Case "P"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    FnChangeColValues("evOprtnTag", Action)
                    ProcPrintAction()
                    ' This writes back the character saved at the start. Starting from tag V, the
                    ' sequence is V, then P, then V, so printing leaves the page's mode unchanged.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))


                Case "H"


                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()

                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
               "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
             "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action)
                        ProcGetHistoryAction()

                    End If

                ' GetDraft and GetUnauthorised follow the shared shape and pass False as the third
                ' argument in their local branches.
                Case "G"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
               "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
             "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()

                    End If


                Case "U"
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
       "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
     "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()

                    End If


                ' Execute redirects from view mode like the other cases, but its local branch also
                ' restores the saved tag afterwards.
                Case "E"

                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScreenID & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
          "&SCRTYP=" & StrScrType & "&CHILD=" & "YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrTabCode & "&MID=" & StrMID & "&SCR=" & StrScreenID & "&MPT=" & StrMasterPage & _
        "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' For a page entered with tag M, PreTBAction holds M. The tag becomes E
                        ' for ProcExecuteAction and then goes back to M.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"))


                    End If

            End Select
            ' These calls run after every case that completes the Select, including the redirect
            ' branches, so tag changes and handler results end up in storage and session.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch
            ' Exceptions from the audit insert, the handlers or the redirects are passed to the
            ' caller unchanged.
            Throw
        End Try


    End Function
End Class
End Namespace
