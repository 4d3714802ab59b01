' Declares the server-side fields of a web page whose markup holds a grid, two date controls,
' several custom text inputs, drop-down and multi-line inputs, plain HTML buttons and many hidden
' inputs, together with the helper objects and strings the page's code uses. No event handlers
' appear here; declaring the controls WithEvents lets handlers in the partial class attach to them
' with Handles clauses. The helper objects are built by field initializers, which run inside the
' constructor each time ASP.NET creates the page, so every request gets its own set. One
' initializer calls an object made by an earlier one, so the order of those declarations matters.
Imports Microsoft.VisualBasic
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationManager
Imports System.Data
Imports TTDateWeb.TTControl

Imports OM_FAS
Imports DAL_FAS
Imports WELNONO.SAM
Imports WELNONO
Imports System.Web.HttpServerUtility
Imports WELNONOFRW.FRW
Imports WELNONO.DAL_WELNONO

Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET fills each Protected field with the markup control whose ID matches the field name,
    ''' so renaming either side without the other leaves that field Nothing at run time.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs keep their values across postbacks because the browser sends them back with
    ''' the form, which makes them the page's way of carrying state from one request to the next.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDTransactions As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOHeadType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTDrawnBr As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTOppAcctId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTOppBrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTOppOprID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The grid, the TTDateWeb date controls and the TTtext inputs below are custom control types,
    ''' so each field's declared type has to match the control type used for that ID in the markup.
    ''' </summary>
    Protected WithEvents GRDTransactions As WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents LBLOppPrdId As System.Web.UI.WebControls.TextBox
    Protected WithEvents LCBOHeadType As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLOppPrdId As System.Web.UI.WebControls.Label
    Protected WithEvents LMULNarration As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDBusnDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDInstrDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNCommAmount As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNDDAmount As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNInsGrpID As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNServiceTax As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTChequeDt As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTChequeNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDrawnBr As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTFavouring As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInstrNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOppAcctId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOppBrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOppOprID As System.Web.UI.WebControls.Label
    Protected WithEvents MULNarration As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTDBusnDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDInstrDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTTNInsGrpID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTDrawnBr As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOppAcctId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOppBrId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTOppOprID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCommAmount As TTtext.FRW.TTtext
    Protected WithEvents TTNDDAmount As TTtext.FRW.TTtext
    Protected WithEvents TTNInsGrpID As TTtext.FRW.TTtext
    Protected WithEvents TTNServiceTax As TTtext.FRW.TTtext
    Protected WithEvents TXTChequeDt As TTtext.FRW.TTtext
    Protected WithEvents TXTChequeNo As TTtext.FRW.TTtext
    Protected WithEvents TXTDrawnBr As TTtext.FRW.TTtext
    Protected WithEvents TXTFavouring As TTtext.FRW.TTtext
    Protected WithEvents TXTInstrNo As TTtext.FRW.TTtext
    Protected WithEvents TXTOppAcctId As TTtext.FRW.TTtext
    Protected WithEvents TXTOppBrId As TTtext.FRW.TTtext
    Protected WithEvents TXTOppOprID As TTtext.FRW.TTtext
    Protected WithEvents VGRDTransactions As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDBusnDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDInstrDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' This must stay above StrSeperator, because VB runs field initializers in declaration order
    ''' and the next line calls this object; placed after it, the call would hit Nothing and throw
    ''' while the page is being constructed.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions()
    ''' <summary>
    ''' The delimiter is looked up once per page instance using the key "GetIt", then reused for the
    ''' rest of the request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' This DataSet is created empty, while dsFlds below is only declared and stays Nothing until
    ''' something assigns it, so code reading dsFlds has to run after that assignment.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error message begins as an empty ERRMSG element rather than Nothing, so it is already
    ''' well-formed XML before any error is recorded.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overrides are off by default and stay off unless code in the page sets this flag during the
    ''' request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Each of these helper objects is constructed with every page instance, whether or not the
    ''' request uses it; an exception from any of their constructors stops the page from being
    ''' created.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This array of Collection objects is declared without a size, so it is Nothing until it is
    ''' assigned or ReDim'd, and indexing it before then throws.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New WELNONO.FAS.OM.OM_BOEntry
    ''' <summary>
    ''' IsChildPage and blnHasChildPage begin as False (blnHasChildPage explicitly, IsChildPage by
    ''' the Boolean default), so any child-page handling depends on code setting them during the
    ''' request.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    ''' <summary>
    ''' These page names are kept as plain strings, so renaming either .aspx file means updating the
    ''' matching value here; StrAddPageName holds this page's own file name.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_BOEntry_View.aspx"
    Dim StrAddPageName As String = "UL_BOEntry_Add.aspx"

    ''' <summary>
    ''' The body is empty, but VB still calls the base Page constructor and then runs every field
    ''' initializer above inside it, so this is where all the New helper objects and the delimiter
    ''' lookup actually take place.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
