' Sets up the state of an ASP.NET page class. It holds helper, security, audit and data-access
' objects, default strings and flags, and the server controls the page markup binds to. ASP.NET
' builds a new page instance for each request, so every field initializer here runs again for each
' request and no field value carries between requests. Option Strict Off lets this file use late
' binding and implicit narrowing conversions.
Option Strict Off
Imports System.Data
Imports System.Text
Imports System.Web
Imports TTSelector
Imports TTDateWeb.TTControl
Imports WELNONO.SAM
Imports OM_FAS.FAS
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports TTtext.FRW

Namespace WELNONO
Partial Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The delimiter field below calls this helper during construction, so this declaration must
    ''' stay above it. VB runs field initializers in declaration order, and moving the helper below
    ''' would leave it Nothing when the call runs.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is fetched once per page instance, using the literal key "GetIt", before any
    ''' page event runs.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As DataSet = New DataSet
    ''' <summary>
    ''' The error message starts as an empty ERRMSG element rather than an empty string, so it is
    ''' already a well-formed XML fragment.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overriding starts disabled for each request, whatever a previous request set.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Unlike dsXML, this dataset is not created here and stays Nothing until something assigns it.
    ''' </summary>
    Dim dsFlds As DataSet
    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This array of collections has no elements and no bounds until it is assigned.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans_SO

    Dim IsChildPage As Boolean

    Dim ActionTag As String
    Dim objErr As ErrorHandler = New ErrorHandler
    Dim objTdll As New StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder()

    ''' <summary>
    ''' The page starts each request assuming it has no child page.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' The view and add page names are fixed file names held as plain strings.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_SO_Add.aspx"
    ''' <summary>
    ''' Each control is declared WithEvents, so handlers using Handles clauses can attach to it.
    ''' Each is Protected, so the page class built from the markup can assign the control whose ID
    ''' matches the field name.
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
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' This field uses the framework's own text control type, unlike the standard HTML and web
    ''' controls around it.
    ''' </summary>
    Protected WithEvents TXTPrdID As TTtext.FRW.TTtext
    Protected WithEvents VCBOTxnCyID As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOTxnType As System.Web.UI.WebControls.Label
    Protected WithEvents VGRDTranDet As System.Web.UI.WebControls.Label
    Protected WithEvents VLBLBusnDt As System.Web.UI.WebControls.Label
    Protected WithEvents VTTDValueDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNCrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNDrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFASTxnID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGlHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HDNQryVUAcronym As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' This field is typed as an editable TextBox, not a Label, though its name suggests a label.
    ''' </summary>
    Protected WithEvents lblfilename As System.Web.UI.WebControls.TextBox
    Protected WithEvents userrole As System.Web.UI.WebControls.Label
    Protected WithEvents attachment_tr As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents attach As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents lblattach As System.Web.UI.WebControls.Label
    Protected WithEvents attach_div As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents user_id As System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region
End Class
End Namespace
