' Declares the server controls and page-level helper objects for an ASP.NET page class that is
' split across partial declarations. ASP.NET binds the protected WithEvents fields to markup
' controls with the same IDs. The private fields set up helper objects and default strings each
' time a page instance is built. ASP.NET creates a fresh page object for every request, so values
' that must survive a postback have to travel in posted form fields such as the hidden inputs
' declared here.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.HttpContext
Imports System.Web

Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Protected visibility lets the class that ASP.NET generates from the markup assign these
    ''' fields, and WithEvents allows their events to be handled with Handles clauses. A field stays
    ''' Nothing if the markup has no control with a matching ID, so code touching it would then
    ''' throw.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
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
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnGrdRecStatus As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents VCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents btnAddToGRDFailedTsk As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents VTTDBusnsDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDBusnsDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LCBOExecTime As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTBrId As System.Web.UI.WebControls.Label
    Protected WithEvents GRDFailedTsk As Global.WELNONOFRW.FRW.TTTableControl.Grid
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents TTSelector1 As TTSelector.TTSelector
    Protected WithEvents HdnScrName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnSelRow As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPstBck As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnHide As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnBtnName As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblHeading As System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Global Variables Declaration"
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Initializers run in declaration order, so objUIFunctions must stay above this line.
    ''' Otherwise it would still be Nothing when the delimiter is fetched with "GetIt", and building
    ''' the page would fail with a NullReferenceException.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so it is already well-formed
    ''' XML if it is used unchanged.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"        'SRNOS - 0008801 Common error message div
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String

    ''' <summary>
    ''' Each helper object below is created anew for every page instance, which means once per
    ''' request, so these particular instances are never shared between requests.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objOMan As New WELNONO.FAS.OM.OM_EODLog
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' The page names are kept as plain strings, so renaming either .aspx file means updating these
    ''' values as well.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_EODLog_View.aspx"
    Dim StrAddPageName As String = "UL_EODLog_Add.aspx"
    ''' <summary>
    ''' Unlike dsXML, which is created up front, these three fields start as Nothing and must be
    ''' assigned before use.
    ''' </summary>
    Dim ds As DataSet
    Dim SPName As String
    Dim strXML As String
#End Region

    ''' <summary>
    ''' In Visual Basic the field initializers above run right after MyBase.New() returns. Any
    ''' exception they raise, such as one from the delimiter lookup, therefore surfaces while the
    ''' page object is being constructed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
