' Initializes the page's components; if that throws, it logs the exception, saves an error message
' in session and redirects to a shared error page.
Imports ProcBSFRW.Generic
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports CalteVio
Imports TTtext.FRW

Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()

        Catch Ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(Ex)
            ' The message is saved before redirecting so the error page can read it on its next
            ' request.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
