' Server-side click handlers for the page's toolbar, hidden and navigation buttons. Each handler
' forwards to shared page routines and has the same catch block: publish the exception, put a
' message in Session("TTErrMsg") and redirect to the error page. ViewState keys IsFromEvent,
' IsFromPostBack and PreTBAction carry state between postbacks. btnHidden records "True#btnHidden"
' in IsFromEvent, and btnHdnErrMsg later splits it to restore focus and decide whether to roll the
' toolbar back to the previous action. The client-set HdnErrMsgvalue picks the branch taken in
' btnHdnErrMsg and btnGHUHidden.
#Region "Options"
Option Explicit On

#End Region

#Region "Imports"
Imports TTSelector.TTSelector
Imports System.Data
Imports System.Data.Linq
Imports Talsarel
Imports TTDateWeb.DateValidation
Imports TTDataAccess.FBWDataAccess
Imports TTDataAccess.ULDataAccess
Imports Talsarel.Constants
Imports Talsarel.StaticValues.ActionsKeys
Imports TTSelector
Imports WELNONOFRW.FRW
Imports TTtext.TTTextBox
Imports System.Web.Script.Serialization
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Math
#End Region

Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region "Variable Declaration"

#End Region

#Region "Controls"
#End Region

#Region "ToolBar Button and Hidden Button Click Events"

    Private Sub btnToolHidden_ServerClick(sender As Object, e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Runs the trimmed toolbar action code with False; btnHdnErrMsg makes the same call
            ' with True once HdnErrMsgvalue is "Y".
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' Inside a Catch the VB runtime fills Err from the caught exception, so its number and
            ' description go to GetErrMsg along with ex.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(sender As Object, e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            Dim evntRslt As Object

            ' The attribute is added on the server, so the client script fnOnProcessStart only
            ' runs on clicks after this response is rendered.
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            evntRslt = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' Any result other than "-1" counts as a handled event. IsFromEvent is tagged with the
            ' button name so btnHdnErrMsg can refocus it, the message page is shown and the task
            ' group reloads before exiting.
            If evntRslt <> "-1" Then
                ViewState("IsFromEvent") = "True" & "#" & "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                ' On the "-1" path the record is reloaded and session values reassigned. Any
                ' script in evOMSplValue is then registered as a startup script keyed "btnHidden",
                ' to run when the page next loads.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim strSplScript As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSplScript)
                End If
            End If
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(sender As Object, e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A "1" resets both ToolTxt and PrevToolTxt to "Z" and returns to the previous toolbar
            ' action instead of running the GHU action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Button Click Events"
    Private Sub BtnParent_ServerClick(sender As Object, e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ProcBtnUp()
            ' The flag is only set after ProcBtnUp returns; if it throws, the catch runs and the
            ' flag stays as it was.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(sender As Object, e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(sender As Object, e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(sender As Object, e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim strHErrMsgvalue As String
            Dim tarr As String()

            strHErrMsgvalue = HdnErrMsgvalue.Value

            ' "Y" allows the override: it restores evOprtnTag to PreTBAction and reruns the action
            ' with True. The field is then cleared so a later postback does not repeat the
            ' override.
            If strHErrMsgvalue = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""

            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If

                ViewState("IsFromPostBack") = "False"
                Exit Sub
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' "True#btnHidden" splits into two parts, so IsFromEvent becomes "True" and
                    ' btnHidden gets focus. A value without "#" is kept as is. Three or more parts
                    ' match no case and leave the value unchanged, which sends control to the
                    ' rollback below.
                    tarr = ViewState("IsFromEvent").Split("#")
                    Select Case tarr.Length()
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = tarr(0)
                        Case 2
                            ViewState("IsFromEvent") = tarr(0)
                            SetFocus(tarr(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" Then
                        ' For action "C" with a Process message on a page that has child pages,
                        ' the current evOprtnTag is saved and PreTBAction is forced to "M", so the
                        ' rollback lands in that mode.
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If blnHasChildPage = True Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If

                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ' ToolTxt must hold PreTBAction before FnChangeToPreTBAction runs.
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' The event flag is consumed here, so the next message postback takes the
                    ' rollback path.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

End Class
End Namespace
