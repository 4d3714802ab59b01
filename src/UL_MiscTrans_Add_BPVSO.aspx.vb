' Code-behind for a web page that keeps server-side references to its input, button and label
' controls and runs component setup when the page initializes. The fields are declared WithEvents,
' so handlers in this partial class can attach to them with Handles clauses. Page_Init is the only
' logic here: it calls InitializeComponent, and if that throws, it records the error, puts a
' message in session and sends the browser to a shared error page.
Imports System.Web.UI
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET binds each of these fields to the markup control with the same ID, so renaming a
    ''' field without changing the markup breaks that binding.
    ''' </summary>
    Protected WithEvents TTFTXTGlHeadID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' From here the fields come in sets that share a suffix, such as trBrID: a Label, a TextBox,
    ''' an HtmlInputButton, a second TextBox and another Label. Some sets, such as the one for
    ''' CHQNo, have no button or second TextBox.
    ''' </summary>
    Protected WithEvents LTXTtrBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTtrBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTtrBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTtrBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTtrBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTrnACNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTTrnACNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTTrnACNo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTTrnACNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTTrnACNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQSlNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQSlNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTCHQSlNo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents VTXTCHQSlNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTCHQNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDChqDt As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The date uses a TTDateWeb control instead of a TextBox, and its V label has a _TEXT suffix.
    ''' </summary>
    Protected WithEvents TTDCHQDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDCHQDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInFavour As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTInFavour As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTInFavour As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTNChquehAmt As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' Each of these five TXT fields has a label further down with the same name plus a V prefix.
    ''' </summary>
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTFASTxnID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOTxnCyID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTxnType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTranDet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VLBLBusnDt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDValueDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNDrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFASTxnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGlHeadID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' This value is passed to GetErrMsg as the language for the error message.
    ''' </summary>
    Dim strlang As String

    ''' <summary>
    ''' This runs in the Init stage, before Load and before postback data is applied, so setup done
    ''' here is ready for later events.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

            'CODEGEN: Initialize the page
            InitializeComponent()

        Catch ex As Exception
            ' The exception is published first, so it is recorded before the redirect ends the
            ' response.
            TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into Session because the redirect starts a new request, and the
            ' error page can only read it from there.
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' With one argument, Response.Redirect ends the current response, so nothing after it
            ' runs in this request.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
