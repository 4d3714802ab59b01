' Runs the page's component setup in its Init event; on any failure it publishes the exception,
' keeps an error message in session and redirects the browser to a shared error page.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Web.UI.Page
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Strings
Imports System.Web
Imports System.Web.HttpServerUtility

Imports TBSGeneral
Imports TBS_VB_Compile.TBSGeneral
Imports TBSMessage
Imports TBS_VB_Compile.TBSMessage
Imports TBSLookup
Imports TBSConfirmation
Imports TBSNokouHDU.TBSNokouHDU
Imports CGCheckPW.CGCheckPW
Imports CGEDR.CGEDR

Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Session holds the message across the redirect so the error page can show it.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
