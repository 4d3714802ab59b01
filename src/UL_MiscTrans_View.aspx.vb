' Declares the instance state of an ASP.NET page class: helper and data-access objects from the
' application framework, a field delimiter, a default error-message XML string, flags, page-name
' strings and the WithEvents fields for the page's server controls. The class is Partial, so other
' parts of the same class can read and change these fields directly. No event handlers or page
' logic appear here, only declarations and an empty constructor and initializer. Every field
' initializer runs each time a page object is constructed, and ASP.NET builds a new page object
' for each request. As a result, the helper objects and the DataSet below start fresh on each
' request and are not carried over through these fields.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Xml.Xsl
Imports WELNONO
Imports WELNONO.FAS.OM
Imports System.Text
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Web.SessionState
Imports TTtext.FRW
Imports System.Web.UI.DataBinder
Namespace WELNONO
    Partial Public Class UL_MiscTrans_View
        Inherits System.Web.UI.Page
#Region ".........Variables........."
        'Following is the declarations for Child pages should be auto updated
        Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
        ''' <summary>
        ''' Each page instance creates its own OM_MiscTrans object, so nothing it holds lives past
        ''' the request unless it is stored elsewhere.
        ''' </summary>
        Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans
        Dim objUIFunctions As New clsUIFunctions
        ''' <summary>
        ''' Field initializers run in declaration order, so objUIFunctions must stay declared above
        ''' this line. If it were moved below, it would still be Nothing here and the FnGetDelimiter
        ''' call would throw a NullReferenceException while the page is being constructed.
        ''' </summary>
        Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
        ''' <summary>
        ''' Starts as an empty DataSet with no tables on each request, so code must fill it before
        ''' reading any rows.
        ''' </summary>
        Dim dsXML As New DataSet
        ''' <summary>
        ''' Default value is an empty ERRMSG XML element, so code that reads it before any error is
        ''' recorded gets well-formed XML with no message text.
        ''' </summary>
        Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
        ''' <summary>
        ''' Starts False on every request, because the value is not kept between postbacks by this
        ''' declaration alone.
        ''' </summary>
        Dim blnAllowOverride As Boolean = False
        ''' <summary>
        ''' Both strings below have no initializer, so they stay Nothing until assigned and must be
        ''' checked before string operations.
        ''' </summary>
        Dim StrXmlCaption As String
        Dim StrDetXmlSchema As String
        Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
        Dim objSecurity As New WELNONO.SAM.ClsSecurity
        Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
        Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
        Dim ObjOmMgr As New OM_MainPage
        Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
        Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

        ''' <summary>
        ''' Starts False on every request, like the other flags declared here.
        ''' </summary>
        Dim blnHasChildPage As Boolean = False
        ''' <summary>
        ''' The two page names are fixed strings, so renaming either .aspx file means changing the
        ''' matching value here.
        ''' </summary>
        Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
        Dim StrAddPageName As String = "UL_MiscTrans_Add.aspx"
#End Region
        'Following is the controls added in ACS.
        Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
        ''' <summary>
        ''' These Protected WithEvents fields are filled by ASP.NET from the page markup by matching
        ''' each control ID to a field name. Renaming a field without renaming its control ID leaves
        ''' that field Nothing. WithEvents is what lets handlers in the class attach through Handles
        ''' clauses.
        ''' </summary>
        Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
        Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
        Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
        Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
        ''' <summary>
        ''' Hidden inputs post their Value back with the form, so they carry state between the
        ''' browser and the server across postbacks.
        ''' </summary>
        Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
        Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents btnAddToGRDTranDet As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents DVLBAcctID As System.Web.UI.WebControls.TextBox
        Protected WithEvents DVLBBrID As System.Web.UI.WebControls.TextBox
        Protected WithEvents DVLBGlHeadID As System.Web.UI.WebControls.TextBox
        Protected WithEvents DVLBPrdID As System.Web.UI.WebControls.TextBox
        ''' <summary>
        ''' The grid uses a framework control type rather than a standard WebControls grid, so its
        ''' API comes from that library.
        ''' </summary>
        Protected WithEvents GRDTranDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
        Protected WithEvents HDNBOID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNInsGrpID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNOptnID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNOptnType As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNOptnTypeID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNTxnIDHdr As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDNTxnInsGrpSlNo As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents LMULNarration As System.Web.UI.WebControls.Label
        Protected WithEvents LTTDBusnDt_TEXT As System.Web.UI.WebControls.Label
        Protected WithEvents LTXTFASTxnID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBAcctID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBBrID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBCrAmt As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBDrAmt As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBGlHeadID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBPrdID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBTxnCyID As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBTxnType As System.Web.UI.WebControls.Label
        Protected WithEvents LVLBValueDt As System.Web.UI.WebControls.Label
        Protected WithEvents MULNarration As System.Web.UI.WebControls.TextBox
        ''' <summary>
        ''' Like the TTtext field below, this is a custom control type; the markup must register it
        ''' so the ID binds to this field.
        ''' </summary>
        Protected WithEvents TTDBusnDt As TTDateWeb.TTControl.TTDateWeb
        Protected WithEvents TTFTXTFASTxnID As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents TXTFASTxnID As TTtext.FRW.TTtext
        Protected WithEvents VGRDTranDet As System.Web.UI.WebControls.Label
        Protected WithEvents VLBAcctID As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBBrID As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBCrAmt As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBDrAmt As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBGlHeadID As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBPrdID As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBTxnCyID As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBTxnType As System.Web.UI.WebControls.TextBox
        Protected WithEvents VLBValueDt As System.Web.UI.WebControls.TextBox
        Protected WithEvents VTTDBusnDt_TEXT As System.Web.UI.WebControls.Label
        Protected WithEvents VTXTFASTxnID As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBBrID As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBGlHeadID As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBPrdID As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBTxnCyID As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBTxnType As System.Web.UI.WebControls.Label
        Protected WithEvents VVLBValueDt As System.Web.UI.WebControls.Label
        Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
        Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
        ''' <summary>
        ''' HtmlGenericControl lets the server reach plain HTML elements marked runat=server, such
        ''' as toggling their visibility or attributes.
        ''' </summary>
        Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
        Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private designerPlaceholderDeclaration As System.Object
#End Region

        ''' <summary>
        ''' The constructor body is empty, but VB runs all the field initializers above after the
        ''' base Page constructor and before this body. Constructing the page therefore creates
        ''' every helper object and calls FnGetDelimiter.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

End Namespace
