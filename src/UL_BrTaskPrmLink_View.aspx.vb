' Declares, as a partial Page class, the controls the page binds from its markup and the helper
' objects and flags it keeps for one request. Controls are Protected WithEvents fields that
' ASP.NET fills by matching control IDs, so handlers can attach to them with Handles clauses. The
' helper fields are built by their initializers whenever the page is constructed. ASP.NET
' constructs a new page object for each request, so none of this state survives between postbacks
' except what the hidden inputs carry back in the posted form. Initializers run in declaration
' order, which matters because one of them uses another.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpException
Imports System.Web.UI.Page
Imports System.Web.Security.MembershipUser
Imports System.Web.Security.Membership
Imports System.Web.SessionState

Imports WELNONOFRW.FRW.TTExceptn
Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.DT_Utilities
Imports System.Data
Imports System.Math
Imports WELNONO.SAM


Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Instance field initializers in this class run right after the MyBase.New call, so every
    ''' helper created with New below exists before any page event fires.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each control field must share its name with a control ID in the page markup. If none
    ''' matches, ASP.NET leaves the field Nothing, and any use of it throws a
    ''' NullReferenceException.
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
    ''' Hidden inputs post their Value back with the form, so unlike the class fields below they can
    ''' carry data from one request to the next.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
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
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDPrmDet As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOExecTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTBrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTTaskId As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Global anchors the grid type at the root namespace, so WELNONOFRW is not looked up inside
    ''' the enclosing WELNONO namespace first.
    ''' </summary>
    Protected WithEvents GRDPrmDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNTskBrLnk_FK As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskId As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBOptionalPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBOutputPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPrmId As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPrmName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPrmvalue As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTBrId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTTaskId As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The Global prefix makes the name resolve from the root namespace, so a TTtext type or
    ''' namespace inside WELNONO cannot take its place.
    ''' </summary>
    Protected WithEvents TXTBrId As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTTaskId As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDPrmDet As System.Web.UI.WebControls.Label
    Protected WithEvents VLBOptionalPrm As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBOutputPrm As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrmId As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrmName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrmvalue As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTaskId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "I.Declaration"

#Region "1.1 Class level Variable Declarations"
    ''' <summary>
    ''' Must stay declared above StrSeperator, whose initializer calls this object. If it were moved
    ''' below, it would still be Nothing when that call runs and construction would throw.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Fetched once per page instance with the key GetIt, at construction time, before any request
    ''' data is read.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String
    ''' <summary>
    ''' Created empty here, unlike dsFlds, which stays Nothing until something assigns it.
    ''' </summary>
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than Nothing or an empty string.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Explicitly starts False, so a fresh page instance never begins with override allowed.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    Private StrRtnErrMsg As String
    Private StrXmlCaption As String

    ''' <summary>
    ''' Not initialized, so this string is Nothing until assigned, unlike StrErrMsg.
    ''' </summary>
    Private StrDetXmlSchema As String
    Private dsFlds As DataSet
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared with no bounds, so the array is Nothing until it is assigned or ReDim'd, and
    ''' indexing it before then throws.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' Not initialized, so it starts False, the same as blnHasChildPage, which sets False
    ''' explicitly.
    ''' </summary>
    Private IsChildPage As Boolean
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip

#End Region
    ''' <summary>
    ''' Like the other New helpers, a fresh instance is built with every page object, so it holds
    ''' nothing from earlier requests.
    ''' </summary>
    Private objOMan As New WELNONO.FAS.OM.OM_BrTaskPrmLink
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are plain strings, so renaming either .aspx file is not caught at compile
    ''' time. The first matches this page's own file name.
    ''' </summary>
    Private StrOpenPageName As String = "UL_BrTaskPrmLink_View.aspx"
    Private StrAddPageName As String = "UL_BrTaskPrmLink_Add.aspx"

#End Region


End Class
End Namespace
