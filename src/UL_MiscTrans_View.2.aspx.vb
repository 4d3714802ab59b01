Option Strict On
Namespace WELNONO

Partial Public Class UL_MiscTrans_View
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Any failure while the page's controls are being set up lands here. The exception is
            ' handed to the framework's exception manager first, while it is still in scope. The
            ' redirect below ends the request, so nothing after it in this handler runs. Keeping
            ' this call and the session write ahead of the redirect is what keeps the failure from
            ' being lost.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Inside a Catch block, Visual Basic fills the Err object from the caught exception,
            ' so Err.Number and Err.Description describe the same failure as ex. The message goes
            ' into Session under the key "TTErrMsg" because the redirect starts a new request, and
            ' Session is what carries data from this request to the next. It has to be written
            ' before the redirect, and the key has to stay in step with whatever reads it on the
            ' error page.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' Response.Redirect with one argument ends the response. It does this by raising a
            ' thread abort, so the rest of the page life cycle never runs for this request,
            ' including Load and the grid binding. That abort starts inside the Catch, so this Try
            ' does not catch it again. The leading slash makes the path resolve from the web site
            ' root, not the application root, so the page is the same at any folder depth.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region

End Class
End Namespace
