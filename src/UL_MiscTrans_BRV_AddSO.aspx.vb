' Declares the per-instance state and server controls for an ASP.NET page, as one part of a
' partial class that inherits System.Web.UI.Page. Field initializers create the helper objects for
' UI functions, security, audit trail, XML messages, error handling, string handling, encoding and
' data access when the page object is built. ASP.NET builds a new page object for each request, so
' none of these fields carries state from one request to the next. The control fields at the end
' bind to the server controls with the same IDs in the page markup.
#Region "Imports"

Imports WELNONO.FAS.BS
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.Utility
Imports WELNONO.DAL_WELNONO

Imports System.Math
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath

Imports WELNONOFRW.FRW
Imports TTDateWeb.TTControl
Imports TTSelector.FRW.TTSelector

#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

#Region "Page Level Variable "
    Private objUIFunctions As clsUIFunctions = New clsUIFunctions
    ''' <summary>
    ''' The separator is computed while the page object is being constructed. VB runs field
    ''' initializers in declaration order, so objUIFunctions must stay declared above this line.
    ''' Otherwise the call would run against Nothing and throw a NullReferenceException.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

    Private strlang As String
    ''' <summary>
    ''' Starts as an empty DataSet with no tables, fresh for each page instance.
    ''' </summary>
    Private dsXML As DataSet = New DataSet
    ''' <summary>
    ''' The starting value is an empty ERRMSG XML element rather than an empty string, so it is
    ''' already well-formed XML before any message is set.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Class-level Dim is Private, so this flag stays False unless code in this class sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False

    Private StrXmlCaption As String

    Private objAudTrl As WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial = New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As SAM.ClsSecurity = New SAM.ClsSecurity

    Private ObjWELNONO As DAL_WELNONO.clsWELNONO = New DAL_WELNONO.clsWELNONO

    Private objXmlMsg As WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage = New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As OM_MainPage = New OM_MainPage

    Private StrScrType As String
    ''' <summary>
    ''' Created eagerly like the other helpers, so its construction cost is paid even on requests
    ''' that never use it.
    ''' </summary>
    Private objOMan As FAS.OM.OM_MiscTrans_BRVSO = New FAS.OM.OM_MiscTrans_BRVSO

    Private ActionTag As String
    Private objErr As WELNONOFRW.FRW.TTErrorHandler.ErrorHandler = New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As WELNONOFRW.FRW.TTDeveloper.StrManip = New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objEncoder As WELNONOFRW.FRW.TTDeveloper.Encoder = New WELNONOFRW.FRW.TTDeveloper.Encoder
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Stored as bare file names with no folder, so any use of them resolves relative to this
    ''' page's location. StrAddPageName repeats this page's own file name.
    ''' </summary>
    Private StrOpenPageName As String = "UL_MiscTrans_BRV_View.aspx"
    Private StrAddPageName As String = "UL_MiscTrans_BRV_AddSO.aspx"
    Dim ObjDAL As New DAL_SAMCommon

#End Region

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds no value and is not read by any code shown.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Controls"

    ''' <summary>
    ''' Each Protected WithEvents field is assigned by ASP.NET from the markup control with a
    ''' matching ID. WithEvents lets methods in this class attach to that control's events through
    ''' Handles clauses. Renaming a field without renaming its markup ID leaves the field Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' Several Labels repeat an input's name with a V prefix, for example VTXTAcctID beside
    ''' TXTAcctID.
    ''' </summary>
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
    ''' <summary>
    ''' A hidden input, so its value is posted back from the browser with the form.
    ''' </summary>
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LCBOInstrTypCd As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOInstrTypCd As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNInstrNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNInstrNo As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' These are standard TextBox controls, unlike the TTtext inputs declared above.
    ''' </summary>
    Protected WithEvents DTXTDrawnBnk As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTDrawnBnk As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDrawnBnk As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDrawnBr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTXTDrawnBr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDrawnBr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTTDInstrDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTDInstrDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTCInstrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTCInstrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTNChequeNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNChequeNo As Global.System.Web.UI.WebControls.Label

#End Region

End Class
End Namespace
