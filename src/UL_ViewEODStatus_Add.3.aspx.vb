' Handles postbacks from a hidden button, choosing the path from the hidden field value and flags
' kept in ViewState. "Y" reruns the current toolbar action with override allowed; otherwise the
' page finishes a pending up-navigation or reloads the record and returns to the previous toolbar
' mode.
Imports System.Data.SqlClient
Imports TTDateWeb
Imports TTSelector

Imports TTTextServices

Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.FRW

Imports OM.Security
Imports OM.LookUp
Imports OM.FAS
Imports System.Web
Imports DAL_FAS.DAL_FASFunctions


Namespace WELNONO
Partial Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page


#Region " Declarations "



#End Region

    Private Sub btnHdnErrMsg_ServerClick(sender As Object, e As System.EventArgs) Handles btnHdnErrMsg.ServerClick


        Dim ErrMsg As String
        Dim MsgValue() As String
        Try
            ErrMsg = HdnErrMsgvalue.Value
            If ErrMsg = "Y" Then
                blnAllowOverride = True

                ' Resets the operation tag to the saved previous action before the current action
                ' is rerun with override on.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clearing the field keeps a later click from being read as another "Y".
                HdnErrMsgvalue.Value = ""
            Else
                ' Exit Sub below skips the reload, so this path leaves the record untouched.
                If ViewState("IsFromPostBack") = "True" Then


                    Call ProcBtnUp()

                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If

                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' Holds "flag" or "flag#control"; "True#txtName" keeps "True" and focuses
                    ' txtName, while three or more parts leave the value unchanged.
                    MsgValue = ViewState("IsFromEvent").Split("#")
                    Select Case MsgValue.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = MsgValue(0)
                        Case 2
                            ViewState("IsFromEvent") = MsgValue(0)
                            Call SetFocus(MsgValue(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            ' For action "C" with a Process message on a page with children, the
                            ' tag is saved and the previous action is set to "M", so the page
                            ' returns in modify mode.
                            If blnHasChildPage Then

                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' Only the flag is reset here; the record is not reloaded.
                    ViewState("IsFromEvent") = "False"
                End If

            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
