' Declares the server-side state of an ASP.NET Web Forms page: references to its buttons, hidden
' inputs, labels, check boxes, text boxes and a tree view, plus instance fields holding helper
' objects, data sets, flags and page file names. ASP.NET builds a new page object for each
' request, so every field below is re-created and re-initialized on each request, in the order it
' is declared. Values that must outlive a request cannot stay in these fields. They have to travel
' in the hidden inputs, which the browser posts back, or in the controls' own posted state.
Imports System.Web.HttpContext
Imports System.Web.Caching
Imports System.Xml
Imports System.Web
Imports System.Convert
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.Control
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.ControlCollection
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTAuditTrail
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports TTSelector

Namespace WELNONO

Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each control field is Protected and its name has to match a control ID in the page markup,
    ''' because ASP.NET assigns controls to fields by that ID. WithEvents lets methods declared with
    ''' Handles bind to the control's events.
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
    ''' An HtmlInputHidden keeps whatever Value the server writes into it and returns it on the next
    ''' postback. That makes it the channel for passing state between requests and to client script.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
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
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Server CheckBox controls rebuild their Checked state from posted data on each postback.
    ''' </summary>
    Protected WithEvents CHKDirectPosting As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKHasLwLvl As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKMultiCyId As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CHKPostedHead As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents DTXTTopLvlHeadId As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOCyId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOHeadCatg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCBOHeadType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKDirectPosting As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKHasLwLvl As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKMultiCyId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LCHKPostedHead As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBALCATGID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBALCatgName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCatgId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCatgName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTGLHeadId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTHeadName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTopLvlHeadId As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Declared through its Global-qualified type name, so the field resolves even though the
    ''' type's namespace is also imported at the top of the file.
    ''' </summary>
    Protected WithEvents TREGLHeadDet As Global.TTSelector.TTTreeView
    Protected WithEvents TTFTXTBALCATGID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTCatgId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGLHeadId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTTopLvlHeadId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' These text fields use the TTtext.FRW.TTtext control type rather than the standard TextBox
    ''' used for DTXTTopLvlHeadId.
    ''' </summary>
    Protected WithEvents TXTBALCATGID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBALCatgName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCatgId As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTCatgName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTHeadName As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTTopLvlHeadId As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOHeadCatg As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOHeadType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBALCATGID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBALCatgName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCatgId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTCatgName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGLHeadId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTHeadName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTopLvlHeadId As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Must stay declared above StrSeperator. Field initializers run in source order, so if this
    ''' line moved below, the StrSeperator initializer would call FnGetDelimiter on Nothing and
    ''' throw a NullReferenceException while the page is being constructed.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Fetched once per page instance with the key "GetIt", so every use within one request shares
    ''' the same delimiter value.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String

    ''' <summary>
    ''' Starts as an empty DataSet on every request, holding no tables until code fills it.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG XML element rather than an empty string, so the value is already
    ''' well-formed XML before any message is added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Defaults to False on each request, so any override has to be granted again during that
    ''' request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False

    'Object for Audit control

    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' String fields without an initializer start as Nothing, not as an empty string.
    ''' </summary>
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this DataSet is not created here and stays Nothing until it is assigned, so it
    ''' must be set before any member of it is used.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Like the other New fields, this object is constructed with the page instance, so it exists
    ''' before any page event runs.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial

    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared as an array of Collection without a size, so it is Nothing until it is assigned or
    ''' given a size with ReDim.
    ''' </summary>
    Dim ColnEntVar() As Collection

    'Object for security
    Dim StrScrType As String
    ''' <summary>
    ''' A new instance of this type from the FAS.OM namespace is created alongside the page on every
    ''' request.
    ''' </summary>
    Dim objOMan As New WELNONO.FAS.OM.OM_GLHeadCode
    ''' <summary>
    ''' Boolean fields without an initializer default to False.
    ''' </summary>
    Dim IsChildPage As Boolean
    'Object to carry Action Tag
    Dim ActionTag As String

    'For Custom ErrorHandling
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler

    ''' <summary>
    ''' Constructed with the page instance like the other helper objects above.
    ''' </summary>
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' Explicitly False at the start of every request.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Holds a page file name relative to the current folder.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_GLHeadCode_View.aspx"
    ''' <summary>
    ''' Holds the file name of this page itself, matching the name of this code-behind file.
    ''' </summary>
    Dim StrAddPageName As String = "UL_GLHeadCode_Add.aspx"

End Class
End Namespace
