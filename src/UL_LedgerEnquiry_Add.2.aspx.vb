' Runs page component setup at Init; on failure it logs the exception, stores a message in session
' and redirects to the shared error page.
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' Session carries the message because the redirect starts a new request.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
