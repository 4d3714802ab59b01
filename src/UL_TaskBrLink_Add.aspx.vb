' Declares, as a partial ASP.NET page class, the server controls and per-request fields of a web
' form. The form has inputs for task ID, TXTBrId, purpose, sequence number, predecessor, success,
' execution time, frequency and start and end dates, plus a task details grid. ASP.NET creates a
' new page instance for every request and postback, and each field initializer runs then, in
' declaration order. Every object created here is therefore fresh on each request. Values that
' must persist between requests travel in the HtmlInputHidden controls instead. The constructor
' and InitializeComponent have empty bodies, so building the page does nothing beyond running
' these initializers.
Imports System.Data
Imports System.Xml
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.FAS.OM
Imports System.Web.UI.Page
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field is Protected WithEvents so ASP.NET can assign it the markup control whose
    ''' ID matches the field name, and so Handles clauses can attach to its events. If a field is
    ''' renamed without also renaming the control ID in the markup, the field stays Nothing at run
    ''' time.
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
    ''' Hidden inputs like this one send their Value back with each form post. That lets them carry
    ''' state from one request to the next, which the plain fields further down cannot do because
    ''' they are rebuilt on every request.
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
    Protected WithEvents btnAddToGRDTaskDetails As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BTNFrequency As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOExecTime As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTBrId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTTaskId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GRDTaskDetails As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNFreqDet As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBTNFrequency As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOExecTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDEndDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDStartDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNPredec As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNSeqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNSuccess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPurpose As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTDEndDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTDStartDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTFTXTBrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTTaskId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNPredec As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNSeqNo As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNSuccess As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrId As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPurpose As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTTaskId As Global.TTtext.FRW.TTtext
    Protected WithEvents VBTNFrequency As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOExecTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTaskDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VHDNFreqDet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDEndDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDStartDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNSeqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPurpose As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTaskId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This line must stay above StrSeperator. VB runs field initializers from top to bottom, so if
    ''' it moved below, the next line would call FnGetDelimiter on Nothing and throw a
    ''' NullReferenceException while the page is being constructed.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Runs once per page instance, during construction, always with the fixed key "GetIt". Every
    ''' use of StrSeperator within one request therefore sees the same value.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' Starts as an empty DataSet with no tables, so any code that reads a table from it has to
    ''' fill it or add a table first.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The starting value is an empty ERRMSG element, so the string is well-formed XML before any
    ''' error text has been added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Explicitly False here. IsChildPage has no initializer but still starts False, the Boolean
    ''' default. strlang, ActionTag and the uninitialised String fields start as Nothing, not as
    ''' empty strings.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' No DataSet is created here, unlike dsXML, so dsFlds is Nothing until something assigns it.
    ''' </summary>
    Private dsFlds As DataSet


    ''' <summary>
    ''' These helper objects are created anew with each page instance, so none of their internal
    ''' state is kept from one request to the next.
    ''' </summary>
    Private objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared as an array without bounds, so it is Nothing. It has to be sized with ReDim or
    ''' assigned before any element is read, or a NullReferenceException follows.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objOMan As New OM_TaskBrLink
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' StrAddPageName holds this page's own file name, and StrOpenPageName differs from it only in
    ''' the _View suffix in place of _Add.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_TaskBrLink_View.aspx"
    Dim StrAddPageName As String = "UL_TaskBrLink_Add.aspx"

    ''' <summary>
    ''' The body is empty, but the VB compiler puts the field initializers above at the start of the
    ''' constructor, so all of them run before any page event fires.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
