Option Strict Off
Option Explicit On

Imports System
Imports System.Web
Imports WELNONO.BSUtilities
Imports TLDBObj
Imports OM_FAS
Imports DAL_FAS
Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page

#Region "Fn_Actions"
    '^^Procedure Changed on 29/08/2006 for Mc copy
    'Function For Button Actions
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Dispatches one toolbar action code. Each known code writes an audit row unless
        ' blnFrmShowMsg is True, then sets the operation tag. In view mode ("V") most codes hand
        ' over to the add page. Otherwise they run the matching local procedure. The function sets
        ' no return value, so callers always get Nothing.
        Try

            'Preset any button actions
            Dim strMnuId, strScrId, strMnuPath, strAcr As String

            If Not blnFrmShowMsg And Right(Me.FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If
            ' Saves only the last character of the operation tag before any case changes it. Print
            ' ("P") and Execute ("E") restore the tag from this value after their procedure runs.
            ' A multi-character tag therefore comes back as its final character only.
            Me.ViewState("PreTBAction") = Right(Me.FnRtnColValue("evOprtnTag"), 1)

            'Get the toolbar actions
            strMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Items 2 to 4 of the hidden query-string value are the screen id, the menu path and
            ' the access rights. They go into the redirect as SCR, MPT and ACR. Item 1, the menu
            ' id, goes in as MID.
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ' A code matching no case writes no audit row and changes no tag. Only the ViewState
            ' save above and the storage calls at the end run for it.
            Select Case Action
                Case "F"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        ' The audit row is written before the view-mode check. It is logged
                        ' whether the action then redirects or runs here. Now.Date drops the time,
                        ' so only the day is stored, in Global_asax.DateFormat. A call with
                        ' blnFrmShowMsg True skips the audit.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        ' The session key is the linked screen name followed by "CALLED". For a
                        ' linked screen "ABC" the key is "ABCCALLED" with value "F". Session.Add
                        ' replaces any earlier value under the same key.
                        Session.Add(strScrId & "CALLED", "F")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        ' Saves the new tag and field values before redirecting, so the state is
                        ' written before the request moves on.
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Response.Redirect does not end the response.
                            ' Execution leaves the Select and runs the storage calls at the end of
                            ' the method a second time. Child pages get the extra "&CHILD=YES"
                            ' parameter.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action, True)
                        ' Draft ("F") passes True as the third argument to FnChangeColValues.
                        ' Confirm ("C") does the same. The other actions do not.
                        Call ProcDraftAction()
                    End If
                Case "V"        'View Command
                    'Cancel Form Changes and again display fields
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    Me.FnChangeColValues("evOprtnTag", Action)
                    ' View never redirects and has no view-mode branch. It resets the tag to "V"
                    ' and reopens the main page whatever the current mode.
                    ProcMainPgOpenAction()
                Case "D"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "D")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcDeleteAction()
                    End If
                Case "N"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "N")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcAddAction()
                    End If
                Case "M"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "M")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcEditAction()
                    End If
                Case "Z"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    'Cancel Action Must set data fields as well as revert the
                    'Operation Tag to the initial mode of Save(NDS). NECESSARY

                    'Coded For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        ' In view mode the "CALLED" key is set for cancel on both child and
                        ' non-child pages. Only non-child pages redirect here.
                        Session.Add(strScrId & "CALLED", "Z")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If Not IsChildPage Then
                            ' Exit Function is needed here because, unlike the other redirect
                            ' branches, the code below would otherwise go on to cancel on this
                            ' page.
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                            ' Leaving here skips the storage calls at the end of the method. They
                            ' already ran just above.
                            Exit Function
                        End If
                    End If
                    ' A child page never runs ProcCancelAction, in any mode. It steps up through
                    ' ProcBtnUp and marks the session with "BtnUp". It also leaves without the
                    ' final storage calls.
                    If IsChildPage Then
                        Call ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        ' Reached only on a non-child page whose tag is not "V". Here cancel runs
                        ' on this page.
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcCancelAction()
                    End If
                    'Coded For Mc copy Ends Here For Mc copy
                    ';Below list must be based on the actual list for the screen definition
                Case "C"

                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "C")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action, True)
                        ' Passes True as the third argument, like Draft ("F").
                        Call ProcConfirmAction()
                    End If
                Case "A"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "A")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcApprovalAction()
                    End If
                Case "R"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "R")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcRejectAction()
                    End If
                Case "L"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "L")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        ' Clear outside view mode does not change the operation tag. The previous
                        ' mode stays in force after ProcClearAction.
                        Call ProcClearAction()
                    End If
                Case "P"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    Me.FnChangeColValues("evOprtnTag", Action)
                    ' Print has no view-mode check and never redirects. The tag is "P" only while
                    ' ProcPrintAction runs. It is then put back to the character saved in
                    ' ViewState, so the page stays in its earlier mode.
                    Call ProcPrintAction()
                    'For Multiple page-Start
                    Me.FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))

                Case "H"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "H")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcGetHistoryAction()
                    End If
                Case "G"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "G")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcGetDraftAction()
                    End If
                Case "U"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "U")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        Call ProcGetUnauthorised()
                    End If
                Case "E"
                    'To hide Called by Coded For Mc copy
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    'To hide Called by Coded For Mc copy Ends Here For Mc copy
                    If Me.FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrId & "CALLED", "E")
                        Me.FnChangeColValues("evOprtnTag", Action)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & strAcr & "&MID=" & strMnuId & _
                                        "&SCR=" & strScrId & "&MPT=" & strMnuPath, False)
                        End If
                    Else
                        'List of Function keys
                        'F2, F5, F6, F7, F8, F9
                        'Note: Trigger Does not call Check Function, List is cleared
                        ';Below list must be based on the actual list for the screen definition
                        '[When Database is called Initially] NECESSARY
                        Me.FnChangeColValues("evOprtnTag", Action)
                        ' Restoring the previous tag happens only in this branch. After the
                        ' view-mode redirect the tag stays "E".
                        Call ProcExecuteAction()
                        'For Multiple page-Start
                        Me.FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"))
                        'For Multiple page-Ends Here
                    End If

            End Select
            ' Runs after every case that does not exit early, including the redirect branches,
            ' because those redirects do not end the response. The cancel exits above skip it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch
            ' Rethrows the same exception with its stack unchanged. Any error from the audit,
            ' storage or action calls reaches the caller as is.
            Throw
        End Try
    End Function
#End Region 'Function For Button Actions


End Class
End Namespace
