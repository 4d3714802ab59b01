' Runs the page's component setup during initialization and, if that throws, publishes the
' exception, stores an error message in session state and redirects to a shared error page.
Imports System
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into session state because the redirect starts a new request, which
            ' cannot see this request's local values.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


End Class
End Namespace
