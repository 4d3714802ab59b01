' Runs one toolbar action, given as a single letter, for this page and keeps the operation tag
' column evOprtnTag in step with it. For each recognised letter it first writes a screen audit
' entry, unless the caller passes blnFrmShowMsg True. It then either hands the action off to the
' page named by StrAddPageName or runs the matching local Proc routine. The hand-off happens when
' the tag currently reads "V". In that case it stores the letter in Session, switches the tag,
' saves entity columns and dataset fields, and redirects with the four values unpacked from
' HdnPageQryStrVal. State is shared through the tag (read by FnRtnColValue, written by
' FnChangeColValues), ViewState "PreTBAction" and Session. The saves at the end run again on every
' path that does not exit early.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Security.Cryptography
Imports System.IO
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient

Imports TTDataAccess.TTAccess
Imports OMClasses.OMClasses
Imports DAL_FAS.DAL_FAS
Imports WELNONOFRW.FRW

Namespace WELNONO
#Region " Code behind class UL_MiscTrans_BRV_AddRO "
Partial Public Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page



#Region "Function used To Perform Toolbar action and Wrapping Of Group of Functions To be used later"
    'In this Function When ever INNER TOOLBAR Buttons are clicked It will pass 
    'Action Parameter Based on Toggle Button settings of INNER TOOLBAR Buttons
    'It Checks First Whether this button Function or Action was Already Performed or not 
    'It will call respective Functions based on the Actions
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Entry point for inner toolbar presses. A letter that matches no Case writes no audit and
    ''' runs no handler, but it still updates PreTBAction and repeats the two saves at the end. With
    ''' blnFrmShowMsg True, every audit insert below is skipped and the rest of each branch runs
    ''' unchanged.
    ''' </summary>
    Private Function FnToolbarActions(ByVal Action As String, _
                                   Optional ByVal blnFrmShowMsg As Boolean = False) As Object
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
        ' The Catch rethrows with a bare Throw, so the caller gets the original exception and
        ' stack trace. Nothing is undone, so Session entries and tag changes made before the
        ' failure stay in place.
        Try
            ' Repeating the action already held in the tag's last character is not blocked;
            ' execution continues into the same branch again.
            If blnFrmShowMsg = False And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
                'Add MSG Alerts for Audit
            End If
            'Klocwork 28 Apr 2014
            ViewState.Item("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' PreTBAction was captured just above from the tag's last character, before any branch
            ' changes the tag. The P branch, and the E branch when it runs locally, write it back
            ' after their handler so the page returns to its earlier mode.
            Dim strMP As String
            Dim strSECTID As String
            Dim strMPT As String
            Dim strACRES As String
            ' The hidden field carries four positional values. Position 1 becomes MID and is also
            ' the screen identifier given to every audit insert; 2 becomes SCR and prefixes the
            ' Session key; 3 becomes MPT; 4 becomes ACR in the redirect query string.
            strMP = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strSECTID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACRES = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Most branches follow one pattern: audit with the action's label, then redirect when
            ' the tag is "V", otherwise set the tag and call the local handler. V and P skip the
            ' tag test, Z has its own child-page path, and L leaves the tag alone when it runs
            ' locally.
            Select Case Action
                ' Audit label "Draft".
                Case "F"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    ' A tag of "V" means the page is in view mode. The action is then not
                    ' performed here but passed to the add page together with the letter that
                    ' triggered it.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Session.Add replaces any earlier value under the same key. For example,
                        ' a section id of "12" stores "F" under "12CALLED", so the target page can
                        ' see which button sent it there.
                        Session.Add(strSECTID & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' Entity columns and dataset fields are saved before redirecting so the
                        ' target page can read the current record from storage and Session.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Redirecting with endResponse False does not stop this method. Execution
                        ' continues past End Select, so both saves run a second time before the
                        ' response is sent. IsChildPage adds CHILD=YES to the same query string.
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Draft passes True as the third argument here; among the local branches
                        ' only Confirm does the same, and all others pass False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If
                ' Audit label "View". There is no view-mode test: the tag is always set to "V" and
                ' the main page is reopened, so later presses take the redirect path.
                Case "V"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If

                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()
                ' Audit label "Delete"; same hand-off rule as Draft.
                Case "D"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Local delete runs only when the page was not in view mode.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If

                ' Audit label "Add"; same hand-off rule, then ProcAddAction locally.
                Case "N"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If

                ' Audit label "Modify"; same hand-off rule, then ProcEditAction locally.
                Case "M"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                ' Audit label "Cancel". This branch differs from the others because child pages
                ' never redirect here; they go back through ProcBtnUp instead.
                Case "Z"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        ' Only a non-child page redirects in view mode. It then exits at once,
                        ' skipping the final saves, which were already done just above.
                        If Not IsChildPage Then
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                            Exit Function
                        End If
                    End If
                    ' This is reached by any child page, whether or not it was in view mode.
                    ' Outside view mode the tag is left unchanged. Exit Function also skips the
                    ' two saves at the end.
                    If IsChildPage Then
                        Call ProcBtnUp()
                        ' BtnTriggered records in Session that the cancel was handled by moving up
                        ' rather than by ProcCancelAction.
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' This is reached only by a non-child page that was not in view mode. The
                        ' tag becomes "Z" and the final saves then persist it.
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                ' Audit label "Confirm"; same hand-off rule as Draft.
                Case "C"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' Like Draft, the local confirm passes True as the third argument to
                        ' FnChangeColValues.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                ' Audit label "Approval"; same hand-off rule as the other actions.
                Case "A"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        'THIS AREA FOR CHECKING FILE IS UPLOAED OR NOT 
                        FnChangeColValues("evOprtnTag", Action, False)
                        ' An empty lblfilename means no file name is shown, and approval runs
                        ' directly. For any non-empty text, fnrenamefile runs first, so any rename
                        ' happens before ProcApprovalAction.
                        If lblfilename.Text = "" Then
                            ProcApprovalAction()
                        Else
                            fnrenamefile()

                            ProcApprovalAction()
                        End If
                    End If
                ' Audit label "Reject"; same hand-off rule, then ProcRejectAction locally.
                Case "R"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                ' Audit label "Clear"; in view mode it redirects like the others.
                Case "L"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    'Add MSG Alerts for Audit
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        ' The local clear does not call FnChangeColValues, so the tag keeps its
                        ' earlier value. The saves at the end store it unchanged.
                        ProcClearAction()

                    End If
                ' Audit label "Print". There is no view-mode test and no redirect; printing always
                ' runs on this page.
                Case "P"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If

                    ' The tag is "P" only while ProcPrintAction runs, so that code sees a print in
                    ' progress.
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcPrintAction()
                    ' This restores the tag's earlier last character. For example, with a tag of
                    ' "V" before the call, the tag goes V to P to V, and the page stays in view
                    ' mode after printing.
                    FnChangeColValues("evOprtnTag", ViewState.Item("PreTBAction"), False)
                ' Audit label "History"; same hand-off rule, then ProcGetHistoryAction locally.
                Case "H"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If
                ' Audit label "GetDraft"; same hand-off rule, then ProcGetDraftAction locally.
                Case "G"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If
                ' Audit label "GetUnauthorised"; same hand-off rule, then ProcGetUnauthorised
                ' locally.
                Case "U"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                ' Audit label "Execute"; same hand-off rule as the other actions.
                Case "E"
                    If blnFrmShowMsg = False Then
                        'Here Add Default Audit Control Values From FRW for Every Toolbar Operation 
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If

                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strSECTID & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                        Else
                            '    'Klocwork 28Apr2014
                            Response.Redirect(StrAddPageName + "?ACR=" + strACRES + "&MID=" + strMP + "&SCR=" + strSECTID + "&MPT=" + strMPT + "&SCRTYP=" + StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' As with Print, the tag returns to the value saved in PreTBAction after
                        ' the local execute. On the view-mode path, by contrast, the tag stays "E"
                        ' across the redirect.
                        FnChangeColValues("evOprtnTag", ViewState.Item("PreTBAction"), False)
                    End If
            End Select
            ' These saves run after every branch that reaches End Select, including the redirect
            ' paths. That is because Redirect with False lets execution continue, so the stored
            ' columns and Session fields reflect the final tag. Only the early exits in the Cancel
            ' branch skip them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            'Klocwork 28 Apr 2014
            Throw
        End Try
    End Function
#End Region

End Class
#End Region

End Namespace
