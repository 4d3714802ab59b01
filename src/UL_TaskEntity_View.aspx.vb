' Holds the server-side state of a page that shows a task entity record. That state includes text
' boxes and labels for task, component, query and parameter fields, a parameter grid, navigation
' and menu buttons, status-bar cells, and hidden inputs that carry values between browser and
' server. Helper objects for UI functions, security, audit trail, XML messaging, error handling
' and the task entity object model are created as field initializers, so each new page instance
' gets its own set. The constructor only calls the base constructor, and the field initializers
' run in declaration order right after that call.
Imports DAL_FAS.DAL_FAS
Imports System.Web.HttpUtility
Imports WELNONO
Imports WELNONOFRW.FRW.TTAuditTrail
Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each WithEvents field lets handlers attach to the control's events with Handles clauses. The
    ''' page framework fills these fields by matching control IDs in the markup, so a field renamed
    ''' without changing its markup ID stays Nothing.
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
    ''' The Value of a hidden input is posted back with the form, which makes these fields the
    ''' channel for values that browser script and server code pass to each other across postbacks.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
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
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnAddToGRDParamDet As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CHKOptionalPrm As System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKOutputPrm As System.Web.UI.WebControls.CheckBox
    ''' <summary>
    ''' The parameter grid's type comes from the application's own framework rather than System.Web,
    ''' so its events and members are defined there, not by ASP.NET.
    ''' </summary>
    Protected WithEvents GRDParamDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNPrmId As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCHKOptionalPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LCHKOutputPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskId As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCompClass As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCompFnName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCompFnRtnType As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCompName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBCompNameSpace As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPath As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPrmName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPrmType As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBQryTxt As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBTaskName As System.Web.UI.WebControls.Label
    Protected WithEvents LVLBTaskType As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTTaskId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents VGRDParamDet As System.Web.UI.WebControls.Label
    Protected WithEvents VLBCompClass As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCompFnName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCompFnRtnType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCompName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBCompNameSpace As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPath As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrmName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPrmType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBQryTxt As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBTaskName As System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBTaskType As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTTaskId As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCompClass As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCompFnName As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCompFnRtnType As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBCompName As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBPath As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBPrmName As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBPrmType As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBQryTxt As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBTaskName As System.Web.UI.WebControls.Label
    Protected WithEvents VVLBTaskType As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This must stay declared before StrSeperator. VB runs field initializers top to bottom, and
    ''' the next line calls into this object, so moving it lower would raise a
    ''' NullReferenceException while the page instance is being built.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is looked up with the key "GetIt" once per page instance, so this call runs on
    ''' every request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' This starts as an empty ERRMSG XML element, so it is well-formed before any message text is
    ''' added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Both Boolean flags here start False on every request because ASP.NET builds a new page
    ''' object each time. A True value therefore has to be set again within the request that needs
    ''' it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String
    ''' <summary>
    ''' These helper objects are created eagerly with New for each page instance whether or not the
    ''' request uses them, so their constructors run on every hit.
    ''' </summary>
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objOMan As New FAS.OM.OM_TaskEntity
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These hold the file names of this page and of the add page as plain strings without a folder
    ''' path.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_TaskEntity_View.aspx"
    Dim StrAddPageName As String = "UL_TaskEntity_Add.aspx"

    ''' <summary>
    ''' Only the base Page constructor is called here. VB runs the field initializers above
    ''' immediately after it, so every helper object and string field is set once New returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace
