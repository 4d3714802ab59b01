' Declares the control fields and per-request state for an ASP.NET code-behind page; no event
' handlers or other logic appear here. Each WithEvents field is bound to the markup control with
' the same ID, and WithEvents lets handlers attach with Handles clauses. The Declarations region
' builds helper objects and default values through field initializers. These run in the order they
' are written, every time ASP.NET constructs the page for a request. So nothing here lasts between
' postbacks unless it is stored somewhere else.
Imports WELNONO.FAS.BusinessLayer.UL
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports WELNONO.Message_Queue_Processing
Imports System.DBNull
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Web.Security
Imports System.Web
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTMessageQueue
Imports WELNONO.FAS

Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field name must exactly match the ID of a control in the page markup, or the field
    ''' stays Nothing at run time. Renaming either side without the other breaks the binding.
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
    Protected WithEvents btnAddToGRDParamDet As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOBasedOn As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOCompFnRtnType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOPrmType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CBOTaskType As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents CHKOptionalPrm As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKOutputPrm As Global.System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The grid uses the framework's own table control type rather than a standard WebControls
    ''' grid. Its members and events therefore come from that library, not from System.Web.
    ''' </summary>
    Protected WithEvents GRDParamDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNPrmId As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOBasedOn As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOCompFnRtnType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOPrmType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOTaskType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKOptionalPrm As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKOutputPrm As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCompClass As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCompFnName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCompName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCompNameSpace As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPath As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrmName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTQryTxt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTTaskId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The text inputs use the TTtext.FRW.TTtext control type instead of the standard TextBox. Code
    ''' that reads or sets them must use that type's API.
    ''' </summary>
    Protected WithEvents TXTCompClass As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCompFnName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCompName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCompNameSpace As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPath As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrmName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTQryTxt As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTTaskId As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTTaskName As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOBasedOn As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOCompFnRtnType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOPrmType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTaskType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDParamDet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCompClass As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCompFnName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCompName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPath As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrmName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTQryTxt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTaskId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTaskName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

#Region "Form Designer Code"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' The constructor only chains to the base Page constructor. The instance field initializers in
    ''' Declarations run right after MyBase.New, so every helper object below is created during
    ''' construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Declarations"
    ''' <summary>
    ''' objUIFunctions must stay declared above StrSeperator. Initializers run in textual order, and
    ''' StrSeperator's initializer calls this object. If the order were swapped, that call would
    ''' find Nothing and throw a NullReferenceException during construction.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched once per page instance by key "GetIt". Later code can use this
    ''' cached value instead of asking again.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' dsXML begins as an empty DataSet with no tables. Code that reads a table from it must fill
    ''' it first.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error message starts as an empty ERRMSG XML element rather than an empty string. Code
    ''' that appends to it or parses it can treat it as a well-formed XML fragment from the start.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overriding is off by default for every request; only code that sets this flag to True can
    ''' turn it on.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' StrRtnErrMsg, StrXmlCaption and StrDetXmlSchema have no initializer, so they are Nothing
    ''' until assigned. String comparisons in VB treat Nothing as equal to "", but member calls on
    ''' them would throw.
    ''' </summary>
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String

    ''' <summary>
    ''' Unlike dsXML, dsFlds has no New, so it is Nothing until some code assigns a DataSet to it.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' These helper objects are built eagerly with New for each page instance. Any work their
    ''' constructors do therefore happens on every request, whether or not the request uses them.
    ''' </summary>
    Dim objAudTrl As DAL_AuditTrial = New DAL_AuditTrial
    Dim objSecurity As SAM.ClsSecurity = New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' ColnEntVar is an array variable with no size, so it is Nothing until a ReDim or assignment
    ''' gives it elements.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objOMan As OM.OM_TaskEntity = New OM.OM_TaskEntity
    ''' <summary>
    ''' IsChildPage and ActionTag carry no initializer: the Boolean starts False and the String
    ''' starts Nothing for each request.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' blnHasChildPage is set to False explicitly, which is the same as the Boolean default. Each
    ''' new page instance starts with the flag off.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' The page names are stored as bare file names, so they resolve relative to the current
    ''' request's folder. StrAddPageName equals this code-behind's own page file name, and both must
    ''' be updated if a page is renamed or moved.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_TaskEntity_View.aspx"
    Dim StrAddPageName As String = "UL_TaskEntity_Add.aspx"

#End Region

End Class
End Namespace
