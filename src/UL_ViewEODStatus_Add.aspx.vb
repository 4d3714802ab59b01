' Declares the code-behind for an ASP.NET page that adds entries related to viewing EOD status. It
' holds the page's server controls and the helper objects, datasets and strings its request
' handling works with. The constructor does nothing beyond the base page setup. Every instance
' field is therefore ready as soon as the page object is built.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports DAL_FAS
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
Partial Public Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control is declared WithEvents so that Handles clauses can bind to its events, and
    ''' ASP.NET fills each protected field with the control whose ID in the markup matches the field
    ''' name.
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
    ''' Hidden inputs post their Value back with the form, so values that script writes into them on
    ''' the client reach the server on the next postback.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDEODDet As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lblHeading As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The type comes from the imported TTSelector namespace and is filled from the markup like the
    ''' other controls.
    ''' </summary>
    Protected WithEvents TTSelector1 As Global.TTSelector.TTSelector
    Protected WithEvents HdnScrName As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnSelRow As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPstBck As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnHide As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnBtnName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Instance field initializers run in declaration order, so objUIFunctions must stay above
    ''' StrSeperator, whose initializer calls FnGetDelimiter on it. If the order were swapped, that
    ''' call would hit Nothing and throw a NullReferenceException while the page is being built.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' ASP.NET creates a new page object for every request, so these fields start again from their
    ''' initial values each time and keep nothing between postbacks.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error message begins as an empty ERRMSG element rather than an empty string, so code
    ''' that reads it as XML sees a well-formed element even when no error was recorded.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' The array is declared without bounds, so it stays Nothing until code assigns or ReDims it.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objOMan As New FAS.OM.OM_ViewEODStatus
    ''' <summary>
    ''' Without initializers these start as False and Nothing.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New TTErrorHandler.ErrorHandler
    Dim objTdll As New TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False

    ''' <summary>
    ''' The Add page name is this page's own file name, and the View page name names a second page,
    ''' so code can refer to either page by these fields.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_ViewEODStatus_View.aspx"
    Dim StrAddPageName As String = "UL_ViewEODStatus_Add.aspx"


    ''' <summary>
    ''' These start as Nothing until request handling assigns them.
    ''' </summary>
    Dim ds As DataSet
    Dim SPName As String
    Dim strXML As String

    ''' <summary>
    ''' MyBase.New runs first, then all the field initializers above, in order, before any later
    ''' constructor code.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
