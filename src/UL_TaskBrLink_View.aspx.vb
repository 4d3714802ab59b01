' Declares the server-side half of an ASP.NET page: protected WithEvents fields for the controls
' in its markup, plus private helper objects, data sets and default strings. ASP.NET builds a new
' instance for each request, so every field here starts fresh and keeps nothing across a postback
' on its own. The constructor runs the field initializers from top to bottom. For that reason, a
' helper used by a later initializer must stay declared above it. InitializeComponent is empty, so
' no event wiring or setup happens there.
Imports WELNONO.FAS.OM
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.Serialization
Imports System.Data
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI.HtmlControls
Imports System.IO.File
Imports WELNONOFRW
Imports System.Web.Script.Serialization

Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET fills each of these fields with the control whose ID matches the field name.
    ''' Renaming a field without renaming the ID in the markup leaves the field Nothing at run time.
    ''' WithEvents lets Handles clauses attach to the control's events.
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
    ''' Hidden inputs carry string values between browser script and the server on each postback.
    ''' Their Value is empty, not Nothing, when the browser sends no text.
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
    ''' <summary>
    ''' The grid and TXTBrId use framework control types rather than standard web controls, so their
    ''' members come from those libraries.
    ''' </summary>
    Protected WithEvents GRDTaskDetails As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNFreqDet As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBTNFrequency As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOExecTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBEndDt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPredec As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBPurpose As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSeqNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBStartDt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBSuccess As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LVLBTaskId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTBrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTBrId As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOExecTime As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTaskDetails As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VLBEndDt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPredec As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBPurpose As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSeqNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBStartDt As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBSuccess As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VLBTaskId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTBrId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' The designer keeps this field as a placeholder. Leave it in place so the designer can
    ''' regenerate the declarations around it.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' A class-level Dim is Private. Each New here builds its helper object once per page instance,
    ''' when the constructor runs.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This initializer calls objUIFunctions, so it depends on that field being declared first. VB
    ''' runs field initializers in declaration order. If this line moved above objUIFunctions,
    ''' FnGetDelimiter would be called on Nothing and throw a NullReferenceException while the page
    ''' is being constructed.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String
    ''' <summary>
    ''' dsXML starts as an empty DataSet. dsFlds, declared below, stays Nothing until code assigns
    ''' it, so any code that reads dsFlds must assign it first.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The default is an empty ERRMSG element rather than an empty string, so the value is still
    ''' well-formed XML when no message has been added to it.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    'ERROR OVERRIDEN CODE BIN - TO CHECK WHETHER ERROR CAN BE DISPLAYED AS ERROR OVERRIDE
    Dim blnAllowOverride As Boolean = False
    ''' <summary>
    ''' StrRtnErrMsg, StrXmlCaption and StrDetXmlSchema have no initializer, so they are Nothing
    ''' rather than empty strings until they are assigned.
    ''' </summary>
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' The array is declared without bounds, so it is Nothing until a ReDim or an assignment gives
    ''' it elements.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    ''' <summary>
    ''' With no initializer, IsChildPage defaults to False, the same value that blnHasChildPage sets
    ''' explicitly.
    ''' </summary>
    Dim IsChildPage As Boolean
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objOMan As New FAS.OM.OM_TaskBrLink
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' StrOpenPageName holds this page's own file name, and StrAddPageName holds the name of the
    ''' Add page. Renaming either page file means updating the matching string here.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_TaskBrLink_View.aspx"
    Dim StrAddPageName As String = "UL_TaskBrLink_Add.aspx"

    ''' <summary>
    ''' The empty constructor still runs every field initializer above, after the implicit Page base
    ''' constructor. If any helper constructor throws, creating the page fails at this point.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
End Class
End Namespace
