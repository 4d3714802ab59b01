' Partial code-behind for a page that shows labels, text boxes and lookup buttons, declared here
' as fields bound to server controls of the same IDs. Its only logic runs at the page's Init
' stage, where it calls InitializeComponent. If that call throws, the exception is published, an
' error message is stored in Session, and the browser is sent to a shared error page, so the page
' never reaches later lifecycle stages.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field is set by ASP.NET to the markup control whose ID matches the field
    ''' name, so renaming a field without renaming its control leaves the field Nothing at run time.
    ''' </summary>
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' HtmlInputHidden values travel back in every form post, so these three carry values across
    ''' postbacks without view state.
    ''' </summary>
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents DTXTBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTGLHeadID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTGLHeadTo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LCBOCboDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDBusnsDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDFromDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDToDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGLHeadID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGLHeadTo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGLHeadID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGLHeadTo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents VCBOCboDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDBusnsDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDFromDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDToDate_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadTo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents TTSFieldDtls As Global.TTSelector.TTSelector
    Protected WithEvents lblQryResHead As Global.System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Its value at Init time is the language argument handed to GetErrMsg in the error path below.
    ''' </summary>
    Dim strlang As String

    ''' <summary>
    ''' Handles Me.Init runs this before Load and before any control events, so a failure here stops
    ''' the page early.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Publishing comes before the redirect because Response.Redirect ends the response and
            ' nothing after it runs.
            ExceptionManager.Publish(ex)
            ' Session carries the message because the redirect starts a new request. Err.Number
            ' and Err.Description are filled by Visual Basic when the Catch takes the exception.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
