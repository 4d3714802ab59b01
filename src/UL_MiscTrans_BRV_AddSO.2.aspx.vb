#Region "Imports..."

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDateWeb.TTControl
Imports ttex = WELNONOFRW.FRW.TTErrorHandler

#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
Inherits System.Web.UI.Page

#Region "Web Form Designer Generated Code..."

    'Page_Init:
    'This event method calls the InitializeComponent method which is required for the Web Form
    'Designer and should not be modified in the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()

        Catch ex As Exception
            ' The exception is published before anything else runs because the redirect below ends
            ' the request, so any step placed after it would never execute.
            ttex.ExceptionManager.Publish(ex)

            'If any error occurs during the processing of the page it will be redirected
            'to a specific web page to display the error message and give the user
            'an adequate description of what happened.
            Session.Item("TTErrMsg") = ttex.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' The error text must be in Session before this call, since TTErrPage.aspx reads it on
            ' a separate request. Response.Redirect with one argument ends the response by
            ' throwing ThreadAbortException. That exception is raised inside the Catch block, so
            ' this Try does not catch it again. The path is site-root relative, so it does not
            ' depend on this page's folder.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
End Class
End Namespace
