' Holds the per-request state and server-control references of an ASP.NET code-behind page, with
' no handlers of its own. Field initializers build helper objects, an empty DataSet and an empty
' error-message string each time a page instance is constructed. Because VB runs these
' initializers in declaration order, fields that read other fields must stay below them. The
' Protected WithEvents fields are linked to markup controls through matching IDs, so renaming a
' field means renaming the control in the markup too.
Imports WELNONO.DAL_WelnoNo
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Must stay above StrSeperator: initializers run top to bottom, so moving this line below the
    ''' next one would leave objUIFunctions as Nothing when FnGetDelimiter is called.
    ''' </summary>
    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Runs once per page instance, and ASP.NET creates a new page instance for each request, so
    ''' the delimiter is fetched on every request.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

    ''' <summary>
    ''' Starts with no tables and is recreated on every request, so nothing in it survives a
    ''' postback.
    ''' </summary>
    Dim dsXML As New DataSet()
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than an empty string, so it is already well-formed
    ''' XML before any message is added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False 'Flag to check whether We CAN ALLOW OVERRIDE here.
    Dim StrRtnErrMsg As String
    'Variables for internal use.

    Dim StrXmlCaption As String   'Stores the Captions.
    Dim StrDetXmlSchema As String   'Stores the Schema of Detail.

    Dim objAudTrl As New DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New clsWELNONO

    Dim objXmlMsg As New clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without a size, so the array is Nothing until it is assigned; indexing it earlier
    ''' throws a NullReferenceException.
    ''' </summary>
    Private ColnEntVar() As Collection  'Collection array to fill the QueryString Values.

    Dim objOMan As New FAS.OM.OM_MiscTrans_BRVRO

    Dim ActionTag As String 'Stores the Actiontag from the xml message it is used for Error reporting.
    Dim objErr As New ErrorHandler
    Dim objTdll As New StrManip
    Dim objEncoder As New Encoder

    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Both page names are plain relative file names; StrAddPageName matches this page's own file
    ''' name.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_BRV_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_BRV_AddRO.aspx"
    Private ObjDAL As New DAL_SAMCommon

    ''' <summary>
    ''' Field initializers run after the base Page constructor and before this empty body, so every
    ''' field above is ready once construction finishes.
    ''' </summary>
    Public Sub New()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these buttons. They are HtmlInputButton controls,
    ''' not WebControls.
    ''' </summary>
    Protected WithEvents btnChildMnu As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    'START - Toolbar
    Protected WithEvents BtnHome As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As System.Web.UI.HtmlControls.HtmlInputButton
    'END - Toolbar
    Protected WithEvents TTFTXTBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTFASTxnID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGlHeadID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' TTNCrAmt, TTNDrAmt and the other TTtext inputs each have a Label of the same name with a V
    ''' prefix, for example VTTNCrAmt.
    ''' </summary>
    Protected WithEvents TTNCrAmt As TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As TTtext.FRW.TTtext
    Protected WithEvents TTNDAcctlsas As TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As TTtext.FRW.TTtext
    Protected WithEvents TXTFASTxnID As TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As TTtext.FRW.TTtext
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
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HDNQryVUAcronym As System.Web.UI.HtmlControls.HtmlInputHidden

    'declared for TD-Instr enhancement'
    Protected WithEvents CBOInstrTypCd As System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOInstrTypCd As System.Web.UI.WebControls.Label
    Protected WithEvents VCBOInstrTypCd As System.Web.UI.WebControls.Label
    Protected WithEvents TTNInstrNo As TTtext.FRW.TTtext
    Protected WithEvents LTTNInstrNo As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNInstrNo As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDrawnBnk As System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTDrawnBnk As System.Web.UI.WebControls.Label
    Protected WithEvents TTFTXTDrawnBnk As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTDrawnBnk As TTtext.FRW.TTtext
    Protected WithEvents VTXTDrawnBnk As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDrawnBr As System.Web.UI.WebControls.Label
    Protected WithEvents TXTDrawnBr As TTtext.FRW.TTtext
    Protected WithEvents VTXTDrawnBr As System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDrawnBr As System.Web.UI.WebControls.TextBox
    Protected WithEvents LTTDInstrDt_TEXT As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The labels for this date control end in _TEXT, for example LTTDInstrDt_TEXT and
    ''' VTTDInstrDt_TEXT, unlike the labels for the TTtext inputs.
    ''' </summary>
    Protected WithEvents TTDInstrDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDInstrDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents VTTCInstrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents LTTCInstrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents TTCInstrAmt As TTtext.FRW.TTtext
    Protected WithEvents TTFTXTDrawnBr As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNChequeNo As TTtext.FRW.TTtext
    Protected WithEvents LTTNChequeNo As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNChequeNo As System.Web.UI.WebControls.Label

    'declaration is done for Txnbranch popup in maintenance screen.
    Protected WithEvents LTXTtrBrID As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Unlike the TTtext inputs above, this is a standard TextBox, and it is paired with the
    ''' HtmlInputButton BTXTtrBrID and a second TextBox, DLTXTtrBrID.
    ''' </summary>
    Protected WithEvents TXTtrBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTtrBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTtrBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTtrBrID As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' Declared as a TextBox despite its lbl prefix, so it is read through Text like any TextBox.
    ''' </summary>
    Protected WithEvents lblfilename As System.Web.UI.WebControls.TextBox
    ''' <summary>
    ''' A Label, so any value shown in it is display-only and is not posted back by the browser.
    ''' </summary>
    Protected WithEvents userrole As System.Web.UI.WebControls.Label
End Class
End Namespace
