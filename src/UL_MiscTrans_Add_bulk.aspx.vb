' Declares, as part of a partial ASP.NET page class, the server controls the page markup exposes
' and the page-level fields its handlers use, most of them helper objects created when the page
' instance is built. Field initializers run in declaration order during construction, so
' StrSeperator can call objUIFunctions only because that object is declared above it. The page
' framework creates a new instance for every request, so none of these fields keep their values
' between postbacks. No method here does any work: the designer hook and the constructor are both
' empty.
Imports System
Imports System.Data
Imports System.Math
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports System.Text
Imports System.Xml

Imports Microsoft.VisualBasic
Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO
Imports WELNONO.FAS.OM
Imports WELNONO.DAL_WELNONO
Imports FASCommon
Imports System.IO.StringWriter
Imports System.Web.UI.Page

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each WithEvents field is bound by ASP.NET to the markup control whose ID matches the field
    ''' name, so renaming one side without the other leaves the field Nothing at run time;
    ''' WithEvents also lets Handles clauses attach to that control's events.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTFASTxnID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOTxnCyID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTxnType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOPreAdvpay As Global.System.Web.UI.WebControls.Label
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
    Protected WithEvents lblfilename As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents userrole As Global.System.Web.UI.WebControls.Label
    Protected WithEvents attachment_tr As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents attach As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblattach As Global.System.Web.UI.WebControls.Label
    Protected WithEvents attach_div As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents user_id As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CBOEMI As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOEMI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOEMI As Global.System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The empty body still marks the point where every field initializer below runs, before any
    ''' page event fires.
    ''' </summary>
    Public Sub New()
    End Sub

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This is evaluated during construction and calls the instance created on the line above, so
    ''' moving it above that declaration would call into Nothing and make page creation fail.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet 'Dataset Containing the Messages
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so any text built from it
    ''' begins as a well-formed XML fragment.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String

    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this DataSet is only declared and not created, so it stays Nothing until code
    ''' assigns it.
    ''' </summary>
    Dim dsFlds As DataSet

    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This array of Collection also starts as Nothing and has no bounds until code sizes or
    ''' assigns it.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New OM_MiscTrans_bulk

    ''' <summary>
    ''' Booleans declared without an initializer start as False and strings start as Nothing, so
    ''' IsChildPage and ActionTag begin that way on every request.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    'Declaration of the Local Variables
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are set to fixed file names at construction, and nothing in this class
    ''' reassigns them.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add.aspx"


#End Region

End Class
End Namespace
