' Code-behind for a web page whose server-side button handlers pass toolbar, parent-navigation,
' close and lookup clicks on to procedures of the partial class. Every handler follows the same
' pattern: on any exception it publishes the error, stores a localized message in
' Session("TTErrMsg") and redirects to a shared error page. The error-message button handler
' checks its cases in a fixed order (override, postback, then event flag), and the first two
' return as soon as they run. State carries across requests through hidden input values, ViewState
' and Session.
Imports TTSelector
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports TTExceptionMgr = WELNONOFRW.FRW.TTErrorHandler.ExceptionManager

Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Language code passed to TTException.GetErrMsg when building the error text shown on the
    ''' error page.
    ''' </summary>
    Dim strlang As String

    Dim StrRtnErrMsg As String 'Used For Error Msg
    Dim IsChildPage As Boolean 'Used to check the Page is Child Page Or Not

    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Flag the client sets: "1" sends the GHU handler down its override path, and "Y" does the
    ''' same in the error-message handler.
    ''' </summary>
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Current toolbar action code; handlers read it trimmed and pass it to the toolbar action
    ''' procedures.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden

#Region "GHU Button Server Click"
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            'V1.8
            If HdnErrMsgvalue.Value = "1" Then    '' for override
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
                Exit Sub
            End If
            ' Otherwise the trimmed ToolTxt action runs with False as its second argument.
            Call FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            'V1.8
        Catch SysExecp As Exception
            TTExceptionMgr.Publish(SysExecp)
            ' Err.Number and Err.Description come from the VB Err object and are passed along with
            ' the exception itself.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, SysExecp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "ProcBtnParent_ServerClick"
    '<TTTagRef Name="Procedure" RefId="ProcBtnParent_ServerClick"></TTTagRef>
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            Call ProcBtnUp()
            ' The session marker is set only after ProcBtnUp returns without throwing.
            Session("BtnTriggered") = "BtnParent" 'FA-147
        Catch SysExecp As Exception
            TTExceptionMgr.Publish(SysExecp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, SysExecp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "ProcBtnClose_ServerClick"
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            Call ProcBtnClose()
        Catch SysExecp As Exception
            TTExceptionMgr.Publish(SysExecp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, SysExecp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "btnGetIt_ServerClick"
    '<TTTagRef Name="Procedure" RefId="RecordId"></TTTagRef>
    '''' Procedure __btnGetIt_click 
    '''' Returns    Nothing
    '''' Revisions  2004.08.27 Detail
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            Call FnGetIt()
        Catch SysExecp As Exception
            TTExceptionMgr.Publish(SysExecp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, SysExecp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "btnHdnErrMsg_ServerClick"
    '<TTTagRef Name="Procedure" RefId="btnHdnErrMsg_ServerClick"></TTTagRef>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim strOverride As String 'FIN.6.4 
        Dim aryPage() As String
        Try
            strOverride = HdnErrMsgvalue.Value
            ' Override path: allow override, restore evOprtnTag to the previous action, rerun the
            ' current action with True, then clear the flag so the override does not repeat on the
            ' next postback.
            If strOverride = "Y" Then
                blnAllowOverride = True
                Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                Call FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
                Exit Sub
            End If

            ' The flag is reset to "False" after moving up, so this branch fires once per setting.
            If ViewState("IsFromPostBack") = "True" Then
                Call ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp" 'FA-147
                End If
                ViewState("IsFromPostBack") = "False"
                Exit Sub
            End If

            'V1.0 start

            If Not IsNothing(ViewState("IsFromEvent")) Then

                ' The value may be "flag#controlId"; for example "True#txtName" splits into two
                ' parts, keeps "True" as the flag and moves focus to txtName. A value with two or
                ' more '#' matches no case and is left unchanged.
                aryPage = ViewState("IsFromEvent").Split("#")
                Select Case aryPage.Length
                    Case 0
                        ViewState("IsFromEvent") = "False"
                    Case 1
                        ViewState("IsFromEvent") = aryPage(0)
                    Case 2
                        ViewState("IsFromEvent") = aryPage(0)
                        SetFocus(aryPage(1))
                End Select
            End If


            'V1.0 End
            'V1.2 Start
            If ViewState("IsFromEvent") <> "True" Then
                'V1.2 End
                If ToolTxt.Value = "C" Then
                    'V1.4
                    If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) = True Then
                        ' For action "C" with a stored PROCESS message on a page that has child
                        ' pages, the operation tag is saved and the previous action is forced to
                        ' "M" before restoring.
                        If blnHasChildPage = True Then
                            ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If
                ' Reload the data first, then tag evOprtnTag with the previous action, copy that
                ' action back into ToolTxt, mark the record as modified and switch the toolbar.
                Call FnRetriveFromDs()
                Call FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                ToolTxt.Value = ViewState("PreTBAction")
                FnRecModifyStatus(True)
                Call FnChangeToPreTBAction()
                'V1.2 Start
            Else
                ViewState("IsFromEvent") = "False"
            End If
            'V1.2 End

        Catch SysExecp As Exception
            TTExceptionMgr.Publish(SysExecp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, SysExecp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
