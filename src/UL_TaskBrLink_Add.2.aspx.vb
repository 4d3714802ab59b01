' Runs page initialization; on failure it publishes the exception, saves an error message in
' session and redirects to a shared error page.
Imports WELNONOFRW.FRW.TTErrorHandler
Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' The message is saved before redirecting because the error page runs as a separate
            ' request.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


End Class
End Namespace
