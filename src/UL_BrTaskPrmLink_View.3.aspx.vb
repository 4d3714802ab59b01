' Handles server-side clicks of the page's hidden and toolbar buttons, passing the work to helper
' routines of the same partial class. Handlers share state through ViewState keys. btnHidden
' stores "IsFromEvent" as "True#btnHidden" before it shows a message, and btnHdnErrMsg later reads
' that key, "PreTBAction" and "IsFromPostBack" to decide what happens next. HdnErrMsgvalue carries
' the user's answer into btnHdnErrMsg and btnGHUHidden. Every handler treats exceptions the same
' way: it publishes the exception, stores a message in Session("TTErrMsg") and redirects to the
' error page.
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try

            ' Adds a client onclick so later clicks on this button call fnOnProcessStart before
            ' posting back.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim ProcRetValue
            ProcRetValue = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' Any result other than "-1" shows the message page for the current toolbar code and
            ' exits before the data refresh below.
            If ProcRetValue <> "-1" Then
                ' The "#" lets btnHdnErrMsg split this value into the flag "True" and the control
                ' name to focus.
                ViewState("IsFromEvent") = "True" & "#" & "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)

                Exit Sub
            End If

            ' Reached only when the event routine returned "-1".
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue is registered as a startup script under the key
            ' "btnHidden", so it runs when the response loads in the browser.
            If FnRtnColValue("evOMSplValue") <> "" Then
                Dim strOMSplValue As String = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strOMSplValue)

            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' An answer of "1" resets both toolbar fields to "Z" and reverts to the previous
            ' toolbar action. Any other value applies the current toolbar code.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            ' Set only after ProcBtnUp returns, so an exception leaves the previous value in
            ' place.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)

            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try

            Dim strAns As String = HdnErrMsgvalue.Value
            ' "Y" restores evOprtnTag to PreTBAction and reruns the toolbar action with override
            ' allowed. The answer is then cleared so a later postback does not repeat it.
            If strAns = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' When the refusal came from a postback, the handler only moves up and clears the
                ' flag, and Exit Sub skips the rollback below.
                If ViewState("IsFromPostBack") = "True" Then

                    ProcBtnUp()
                    If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                    ViewState("IsFromPostBack") = "False"

                    Exit Sub
                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim ctrlFieldName() As String

                    '------------------------------------------------------------------------------------------------
                    '   The below code is to set the focus back again to the control from which the event was been
                    '   triggered.
                    ctrlFieldName = ViewState("IsFromEvent").Split("#")

                    ' For example, "True#btnHidden" splits into two parts: the key becomes "True"
                    ' and focus returns to btnHidden.
                    Select Case ctrlFieldName.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = ctrlFieldName(0)
                        Case 2
                            ViewState("IsFromEvent") = ctrlFieldName(0)
                            SetFocus(ctrlFieldName(1))
                    End Select
                    '------------------------------------------------------------------------------------------------
                End If

                ' A key of "True" means the refusal came from a field event, so only the flag is
                ' reset. Otherwise the record is rolled back.
                If ViewState("IsFromEvent") <> "True" Then
                    ' For toolbar code "C", a "PROCESS" message and a child page, the current
                    ' evOprtnTag is kept in OprtnTagTemp and the previous action is forced to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) = True Then
                            If blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' The data is reloaded first. Then evOprtnTag and ToolTxt are reset to
                    ' PreTBAction, the record is marked modified, and the toolbar is switched
                    ' back.
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
