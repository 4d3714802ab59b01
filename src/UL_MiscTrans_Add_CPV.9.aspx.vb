' Declares the code-behind half of an ASP.NET Web Forms page as a partial Page class. It holds
' helper objects from the framework and data-layer libraries, plus Protected WithEvents fields for
' the controls the page markup exposes. All of them are instance fields set up when the page
' object is constructed, and ASP.NET builds a new page object for each request. So nothing here
' survives between postbacks except what the controls post back themselves. Field initializers run
' in declaration order, and one of them depends on an earlier one.
#Region "Namespaces Imported"
Imports System.collections.specialized
Imports System.Configuration.ConfigurationManager
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports DAL_FAS
Imports OM_FAS
Imports WELNONO.DAL_WELNONO

#End Region
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

#Region "Variables and objects Declaration"

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This must stay declared above StrSeperator. VB runs field initializers from top to bottom,
    ''' so moving it below would leave it Nothing when StrSeperator's initializer calls it, and page
    ''' construction would fail with a NullReferenceException.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Evaluated once, when the page object is constructed, by passing the literal "GetIt" to the
    ''' helper. Each request therefore gets its own freshly fetched delimiter.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    ''' <summary>
    ''' dsXML starts as an empty DataSet, whereas dsFlds further down is left Nothing and must be
    ''' assigned before any member of it is used.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so the value is well-formed
    ''' XML before any message is put into it.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False

    ''' <summary>
    ''' These helpers are constructed eagerly for every request, because each request gets a new
    ''' page instance. An exception thrown by any of their constructors surfaces during page
    ''' construction, before any page event runs.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Only the array variable is declared here. It is Nothing until it is sized with ReDim or
    ''' assigned, so indexing it before then throws.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private StrScrType As String
    Private objOMan As New FAS.OM.OM_MiscTrans_CPV
    ''' <summary>
    ''' IsChildPage defaults to False and ActionTag to Nothing, which is what VB gives uninitialized
    ''' Boolean and String fields.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String


    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' The page names are kept as string literals. Renaming either .aspx file means updating the
    ''' matching string here by hand, because nothing checks them at compile time.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add_CPV.aspx"

    Private ObjDAL As New DAL_SAMCommon
    Private strlang As String
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
#End Region

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Protected WithEvents fields are bound by name to the server control IDs in the markup, so
    ''' each field name must equal its control's ID. They are Protected so the class ASP.NET
    ''' generates from the markup, which derives from this one, can reach them. WithEvents lets
    ''' handler methods attach with Handles clauses.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their Value back with the form. That is how values carry from one request
    ''' to the next, given that the page's own fields are rebuilt each time.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton

#Region "this Cycle"

    ''' <summary>
    ''' Controls for the transaction entry area. Several inputs have companion labels whose IDs add
    ''' an L or V prefix to the same stem, for example TXTAcctID with LTXTAcctID and VTXTAcctID, so
    ''' renaming an input means renaming its companions in step.
    ''' </summary>
    Protected WithEvents btnAddToGRDTranDet As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOTxnCyID As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOTxnType As System.Web.UI.WebControls.DropDownList
    Protected WithEvents CHKIsRvrsl As System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTAcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTGlHeadID As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTPrdID As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' GRDTranDet is the framework's Grid type rather than a standard ASP.NET grid, so its members
    ''' come from that library.
    ''' </summary>
    Protected WithEvents GRDTranDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNBOID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNIBTNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNInsGrpID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOptnID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOptnType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOptnTypeID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNTxnIDHdr As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNTxnInsGrpSlNo As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLBusnDt As System.Web.UI.WebControls.TextBox
    Protected WithEvents LCBOTxnCyID As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOTxnType As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKIsRvrsl As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLBusnDt As System.Web.UI.WebControls.Label
    Protected WithEvents LMULNarration As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDValueDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNCrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents LTTNDrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTFASTxnID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGlHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents MULNarration As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' The value date uses a framework date control, and the amount and ID inputs below use the
    ''' framework TTtext control rather than a plain TextBox. The type declared here must match the
    ''' tag used in the markup.
    ''' </summary>
    Protected WithEvents TTDValueDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTAcctID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTFASTxnID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGlHeadID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The credit, debit and cash amount inputs are separate controls, each with its own field;
    ''' only the credit and debit ones have L and V companion labels declared here.
    ''' </summary>
    Protected WithEvents TTNCrAmt As TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As TTtext.FRW.TTtext
    Protected WithEvents TTNCashAmt As TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As TTtext.FRW.TTtext
    Protected WithEvents TXTFASTxnID As TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As TTtext.FRW.TTtext
    Protected WithEvents VCBOTxnCyID As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTxnType As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTranDet As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLBusnDt As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDValueDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNDrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFASTxnID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGlHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The div fields are HtmlGenericControl, so the markup must mark those elements runat="server"
    ''' with matching IDs for them to be bound.
    ''' </summary>
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden


    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' hdnGrdRecStatus, ToolTxt, PrevToolTxt and HdnErrMsgTxt are hidden inputs, so whatever they
    ''' hold comes back on the next postback rather than living in page fields.
    ''' </summary>
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden

    'Menu ID
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents HDNQryVUAcronym As System.Web.UI.HtmlControls.HtmlInputHidden


    ''' <summary>
    ''' Header and status-bar cells are HtmlTableCell fields. They are bound only when the
    ''' corresponding td elements carry runat="server" and the same IDs in the markup.
    ''' </summary>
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


#End Region

#End Region

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' The constructor body is empty. The field initializers above run as part of construction,
    ''' after the base Page constructor and before this body, so any code added here would already
    ''' see those fields set.
    ''' </summary>
    Public Sub New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

End Class
End Namespace
