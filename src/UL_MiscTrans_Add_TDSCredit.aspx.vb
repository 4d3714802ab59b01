' Declares the server-side class of an ASP.NET page: the markup controls it binds to, the helper
' objects it creates and the state fields it keeps, plus a constructor that only calls the base
' Page constructor. Field initializers run in declaration order each time a page instance is
' built, so an object that a later initializer calls must be declared above it.
Imports WELNONOFRW.FRW
Imports WELNONO.FAS
Imports TTDateWeb
Imports WELNONO.FAS.OM
Imports System.Xml
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' ASP.NET binds each of these protected fields to the markup control with the same ID, and
    ''' WithEvents lets Handles clauses attach handlers to their events.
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
    ''' Hidden inputs carry their Value through the browser on each postback, so data put in them
    ''' survives between requests, unlike this page's instance fields.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    Protected WithEvents VCBOTxnCyID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTxnType As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTranDet As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VLBLBusnDt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDValueDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNDrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFASTxnID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGlHeadID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblfilename As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents userrole As Global.System.Web.UI.WebControls.Label
    Protected WithEvents attachment_tr As Global.System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents attach As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblattach As Global.System.Web.UI.WebControls.Label
    Protected WithEvents attach_div As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents user_id As Global.System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' Must stay above StrSeperator, whose initializer calls it; declared below, it would still be
    ''' Nothing at that point and the call would throw a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Runs once for each page instance, and ASP.NET builds a new instance for every request, so
    ''' the delimiter is fetched again on each request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String

    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so the string is well-formed XML before any message is
    ''' added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' These helpers are created with New for each page instance, so no request shares them with
    ''' another.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until code assigns it.
    ''' </summary>
    Private ColnEntVar() As Collection
    Private StrScrType As String
    Private objOMan As OM_MiscTransTDS = New OM_MiscTransTDS

    Private IsChildPage As Boolean
    Private ActionTag As String
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    ''' <summary>
    ''' Holds this page's own file name, while StrOpenPageName names a different page.
    ''' </summary>
    Dim StrAddPageName As String = "UL_MiscTrans_Add_TDSCredit.aspx"

    ''' <summary>
    ''' Field initializers above run right after the MyBase.New call, so every helper object exists
    ''' once construction ends.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class
End Namespace
