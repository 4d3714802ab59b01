' Runs component setup at page Init and, on any exception, publishes it, stores a message in
' Session and redirects to the shared error page.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.HttpContext
Imports WELNONOFRW.FRW
Imports TTtext.FRW
Imports TTDate.FRW
Imports WELNONO.DAL_FAS
Imports WELNONO.OM_FAS
Imports System.Data.SqlClient
Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Try
            'Put user code to initialize the page here
            InitializeComponent()


        Catch ex As Exception 
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' Session carries the message across the redirect, since the error page is served as a
            ' new request.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

End Class
End Namespace
