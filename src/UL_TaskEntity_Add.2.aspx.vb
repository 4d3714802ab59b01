' Initializes the page's components at Init; on failure it logs the exception, stores a readable
' message in session and redirects to the shared error page.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports OM_FAS.UL_TaskEntity
Imports OM_FAS.FRMTM_AppParamMappings
Imports System.Web.UI.HtmlControls
Imports TTSelector.Web.UI
Imports System.Xml.XPath
Imports TTDataAccess.DatabaseLiteral
Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTErrorHandler


Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

#Region "Screen Load"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Err reflects the caught exception here, so its number and description match ex.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region

End Class
End Namespace
