' Declares the server side of an ASP.NET page: the controls bound from its markup, plus the helper
' objects and state the page works with. Each control field is Protected WithEvents so that the
' ASP.NET-generated page class, which derives from this one, can assign the control whose ID
' matches, and so that Handles clauses can attach to its events. ASP.NET builds a new instance for
' every request, so every object created with New and every flag starts afresh on each postback.
' The constructor only calls the Page constructor and InitializeComponent is empty, so all initial
' state comes from field initializers, which run in declaration order.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web
Imports TTtext.FRW
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.XML
Imports System.Diagnostics
Imports System.Security.Cryptography
Imports System.Math
Imports WELNONO.FAS.OM
Namespace WELNONO
Partial Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Field initializers run right after MyBase.New, before any page lifecycle event fires.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Input buttons from the markup. A field gets a server-side reference only when the markup has
    ''' an element with the same ID marked runat=server; otherwise it stays Nothing.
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
    ''' Hidden inputs carry values between browser and server across postbacks, because the page
    ''' object itself is discarded after each request.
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
    ''' <summary>
    ''' Table cells whose content server code can set directly.
    ''' </summary>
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
    ''' <summary>
    ''' Entry fields come in groups that share a stem: for example, TXTBrID goes with LTXTBrID,
    ''' VTXTBrID, DTXTBrID and TTFTXTBrID. The same five-member pattern holds for OprtngBrID,
    ''' AcctID, PrdID and GLHeadID. Keep the prefixes consistent when adding or renaming a field,
    ''' because each name must match an ID in the markup to be bound.
    ''' </summary>
    Protected WithEvents TTFTXTBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DTXTPrdID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTTDAvalDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDValDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTOprtngBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTOprtngBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTOprtngBrID As TTtext.FRW.TTtext
    Protected WithEvents VTXTAcctID As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Each of the two date controls, TTDAvalDt and TTDValDt, has an L and a V label with a _TEXT
    ''' suffix. CBOOption likewise has LCBOOption and VCBOOption.
    ''' </summary>
    Protected WithEvents TTDAvalDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents DTXTAcctID As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTGLHeadID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTTDAvalDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents CBOOption As System.Web.UI.WebControls.DropDownList
    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTGLHeadID As TTtext.FRW.TTtext
    Protected WithEvents LTXTGLHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOOption As System.Web.UI.WebControls.Label
    Protected WithEvents TXTAcctID As TTtext.FRW.TTtext
    Protected WithEvents VTXTOprtngBrID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTBrID As TTtext.FRW.TTtext
    Protected WithEvents LTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTGLHeadID As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTAcctID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTTDValDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOOption As System.Web.UI.WebControls.Label
    Protected WithEvents TXTPrdID As TTtext.FRW.TTtext
    Protected WithEvents DTXTBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents TTFTXTPrdID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTDValDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTOprtngBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents TTSFieldDtls As TTSelector.TTSelector

    ''' <summary>
    ''' Helper objects are created once per page instance and shared by all of its methods for that
    ''' request.
    ''' </summary>
    Dim objCnStr As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Protected WithEvents lblQryResHead As System.Web.UI.WebControls.Label
    Private designerPlaceholderDeclaration As System.Object
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This initializer calls objUIFunctions, so it depends on that field being declared above it.
    ''' If the order were swapped, objUIFunctions would still be Nothing here and constructing the
    ''' page would throw.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so the value is well-formed XML even when no error text
    ''' has been added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, which is created with New, dsFlds is Nothing until something assigns it, so it
    ''' must be set before use.
    ''' </summary>
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity()
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is assigned or ReDim'd; indexing
    ''' it before then throws.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objOMan As New WELNONO.FAS.OM.OM_FASLedgerEnquiry
    ''' <summary>
    ''' Boolean fields such as IsChildPage and blnHasChildPage start False on every request, and
    ''' ActionTag and strlang start as Nothing. Any value that must survive a postback has to be
    ''' restored from a hidden field or similar store.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' The page file names are held as fields, so renaming either .aspx file means updating these
    ''' strings as well.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_LedgerEnquiry_View.aspx"
    Dim StrAddPageName As String = "UL_LedgerEnquiry_Add.aspx"

End Class
End Namespace
