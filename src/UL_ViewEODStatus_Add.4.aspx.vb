Option Explicit On

Imports OM.OM_FAS
Imports TTDateWeb
Imports System.Web.UI.WebControls
Imports DAL_FAS
Imports System.Web
Imports System.Web.UI
Imports WELNONO.FRW_BSClass
Imports System.Data.SqlClient

Namespace WELNONO
Partial Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page


#Region "Function Defination for all action events on Screen"

    ''' <summary>
    ''' FnToolbarActions - Function for All event Actions
    ''' </summary>
    ''' <param name="Action">Action 1 charactors tells operation</param>
    ''' <param name="blnFrmShowMsg">Variable: if value is 1 then from is called on MsgBox click</param>
    ''' <remarks></remarks>
    Private Function FnToolbarActions(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        ' Runs one toolbar action code. On the view screen (tag "V"), most actions save the screen
        ' state, record the action in session and redirect to the add page. Otherwise the matching
        ' Proc routine runs here. No return type is declared, so the function always returns
        ' Nothing.
        Try
            Dim strMenuID As String
            Dim strScrID As String
            Dim strACR As String
            Dim strMasterPage As String
            Dim strPrevaction As String

            'IF FORM IS CALLED BY OK CLICK OF MESSAGES THEN IT WILL PROCEED
            If (Not blnFrmShowMsg) And Right(FnRtnColValue("evOprtnTag"), 1) = Action Then
            End If

            ' Saves the last character of the current operation tag before any branch overwrites
            ' it. The Execute branch restores it afterwards. Only one character is kept, so a
            ' longer tag comes back as its last character.
            Me.ViewState("PreTBAction") = Right(FnRtnColValue("evOprtnTag"), 1)
            ' Positions 1 to 4 of the hidden value supply the MID, SCR, MPT and ACR parameters of
            ' every redirect below. The target page therefore opens with the same values this page
            ' had.
            strMenuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID)
            strScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            strMasterPage = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR)

            ' An action code that matches no case does nothing here but still reaches the storage
            ' calls after End Select.
            Select Case Action
                Case "F"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        ' Audit rows are written only when blnFrmShowMsg is False. When True, the
                        ' call comes from a message box OK click, and every branch below skips the
                        ' audit. Only the date is logged, with the time dropped, in the
                        ' Global_asax.DateFormat pattern.
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Draft")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "F")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            ' Redirect is called with False, so the response is not ended and
                            ' execution carries on. The storage calls after End Select then run a
                            ' second time. Only child pages add CHILD=YES to the query string.
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        ' Draft and Confirm are the only branches that pass True as the third
                        ' argument here. Keep this when editing either branch.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcDraftAction()
                    End If

                ' View never redirects, even when the screen is already in view mode.
                Case "V"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "View")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    FnChangeColValues("evOprtnTag", Action, False)
                    ProcMainPgOpenAction()

                Case "D"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Delete")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "D")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcDeleteAction()
                    End If
                Case "N"

                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Add")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Add Button
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "N")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcAddAction()
                    End If
                Case "M"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Modify")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Modify Button
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "M")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcEditAction()
                    End If

                Case "Z"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Cancel")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Cancel Button
                    'To set the value to 'Z' and then further processing


                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' Cancel differs from the other actions. From view on a main page, it
                        ' redirects and exits at once, skipping the storage calls at the end. On a
                        ' child page it does not redirect.
                        Session.Add(strScrID & "CALLED", "Z")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = False Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                            Exit Function
                        End If
                    End If
                    ' Every child page reaches this point, whether or not it came from view. It
                    ' calls ProcBtnUp, sets BtnTriggered and exits before the closing storage
                    ' calls. Only main pages outside view reach ProcCancelAction.
                    If IsChildPage = True Then
                        ProcBtnUp()
                        Session("BtnTriggered") = "BtnUp"
                        Exit Function
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcCancelAction()
                    End If

                Case "C"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Confirm")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Confirm Button
                    'To set the value to 'C' and then further processing
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "C")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        ' Same third argument True as the Draft branch; the other branches pass
                        ' False.
                        FnChangeColValues("evOprtnTag", Action, True)
                        ProcConfirmAction()
                    End If

                Case "A"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Approval")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Approval Button 
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "A")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcApprovalAction()
                    End If
                Case "R"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Reject")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Reject Button  
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "R")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcRejectAction()
                    End If
                Case "L"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Clear")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Clear Button
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "L")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        ' Clear outside view does not change the operation tag before
                        ' ProcClearAction. The tag keeps its previous value.
                        ProcClearAction()
                    End If

                ' Print only logs and sets the tag. It neither redirects nor calls a Proc routine,
                ' even from view.
                Case "P"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Print")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    FnChangeColValues("evOprtnTag", Action, False)

                Case "H"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on History Button 
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "H")

                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetHistoryAction()
                    End If

                Case "G"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on GetDraft Button                
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetDraftAction()
                    End If

                Case "U"
                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on GetUnauthorised Button
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcGetUnauthorised()
                    End If
                Case "E"

                    'ADD Details of Form Level Added to Audit Trail Table
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Format(Now.Date, Global_asax.DateFormat), "Execute")
                    End If
                    'EOC ADD Details of Form Level Added to Audit Trail Table
                    'To Check if the operation is called from View when click on Execute Button
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(strScrID & "CALLED", "E")
                        FnChangeColValues("evOprtnTag", Action, False)
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage = True Then
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage & "&CHILD=YES"), False)
                        Else
                            Response.Redirect((StrAddPageName & "?ACR=" & strACR & "&MID=" & strMenuID & "&SCR=" & strScrID & "&MPT=" & strMasterPage), False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", Action, False)
                        ProcExecuteAction()
                        ' Puts back the tag saved in PreTBAction, so after execution the screen
                        ' returns to its earlier mode instead of staying at "E". For example, a
                        ' saved "V" makes the tag "V" again.
                        FnChangeColValues("evOprtnTag", CStr(Me.ViewState("PreTBAction")), False)
                    End If


            End Select
            ' Runs after every branch except the two Cancel exits, including after a redirect,
            ' since the redirects here do not end the response.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            Exit Function
        Catch
            ' Rethrows the original exception unchanged. The Try block adds no handling of its
            ' own.
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
