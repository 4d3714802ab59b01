' Declares the server-side fields of an ASP.NET page: helper objects built once per page instance,
' a few state values with fixed defaults, and one field for each server control. Field
' initializers run in declaration order when the page object is constructed, so each initializer
' can use the fields declared above it. The only method, InitializeComponent, is empty. Every
' control field is declared WithEvents, so event handlers can attach to it with a Handles clause.
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports WELNONO.FAS.OM
Imports WELNONO.SAM
Imports WELNONOFRW.FRW.TTUtils
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW
Imports WELNONOFRW
Imports WELNONO


Namespace WELNONO
Partial Class UL_BrTaskPrmLink_Add : Inherits System.Web.UI.Page

#Region " Declarations "

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Evaluated during page construction. ASP.NET builds a new page object for each request, so
    ''' this lookup runs on every request, not once per application.
    ''' </summary>
    Private StrSeperator As [String] = objUIFunctions.FnGetDelimiter("GetIt")
    Private dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so it is already a
    ''' well-formed XML fragment before any message is placed in it.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Defaults to False on each request, because the page object does not keep field values across
    ''' postbacks.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    Dim objAudTrl As New DAL_AuditTrial
    Private objSecurity As New ClsSecurity
    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    Private objOMan As New OM_BrTaskPrmLink

    ' Code related to this form
    Dim objErr As New ErrorHandler
    Dim objTdll As New StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Relative page file names stored as plain strings. A renamed .aspx file will not be caught at
    ''' compile time, so these must be changed by hand to match.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_BrTaskPrmLink_View.aspx"
    Dim StrAddPageName As String = "UL_BrTaskPrmLink_Add.aspx"
#End Region

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' HtmlInputButton is a plain HTML input promoted to a server control, so it can raise
    ''' ServerClick on postback.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton

    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Because of WithEvents, a Handles clause on this field attaches its handler when the field is
    ''' assigned, with no explicit AddHandler.
    ''' </summary>
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Xml web controls render an XML document, optionally through an XSLT transform, straight into
    ''' the page output.
    ''' </summary>
    Protected WithEvents Xml1 As System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Hidden inputs post their Value back with the form, so they carry state between the browser
    ''' and the server across round trips.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Like the other hidden inputs, its Value comes back from the browser on each postback.
    ''' Anything read from it is client-supplied text.
    ''' </summary>
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
#End Region


#Region "Generic fields"
    ''' <summary>
    ''' Table cells declared as server controls, so their contents can be set from server code
    ''' before rendering.
    ''' </summary>
    Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' A Label, unlike the HtmlTableCell fields above it, so its text is set through the Text
    ''' property.
    ''' </summary>
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
#End Region

#Region "Page specific fields"

    Protected WithEvents btnAddToGRDPrmDet As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOExecTime As System.Web.UI.WebControls.DropDownList
    Protected WithEvents DTXTBrId As System.Web.UI.WebControls.TextBox
    Protected WithEvents DTXTTaskId As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' Grid control type from the WELNONOFRW.FRW.TTTableControl namespace, written with the Global
    ''' prefix so the name resolves from the root namespace and not relative to the enclosing
    ''' Namespace WELNONO.
    ''' </summary>
    Protected WithEvents GRDPrmDet As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HDNTskBrLnk_FK As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLNote As System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLOptionalPrm As System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLOutputPrm As System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPrmId As System.Web.UI.WebControls.TextBox
    Protected WithEvents LBLPrmName As System.Web.UI.WebControls.TextBox
    Protected WithEvents LCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLNote As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLOptionalPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLOutputPrm As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPrmId As System.Web.UI.WebControls.Label
    Protected WithEvents LLBLPrmName As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPrmvalue As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTaskId As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Buttons whose names share a suffix with TXTBrId and TXTTaskId, following the same L/V/TTF
    ''' prefix pattern as the label fields around them.
    ''' </summary>
    Protected WithEvents TTFTXTBrId As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTTaskId As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' TTtext.FRW.TTtext is a custom control type. It is referenced by full namespace path rather
    ''' than through the Imports list.
    ''' </summary>
    Protected WithEvents TXTBrId As TTtext.FRW.TTtext
    Protected WithEvents TXTPrmvalue As TTtext.FRW.TTtext
    Protected WithEvents TXTTaskId As TTtext.FRW.TTtext
    Protected WithEvents VCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDPrmDet As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLOptionalPrm As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLOutputPrm As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLPrmId As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLPrmName As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrmvalue As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTTaskId As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' HtmlGenericControl wraps an element such as a div, so server code can change its attributes
    ''' or visibility.
    ''' </summary>
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
#End Region

End Class
End Namespace
