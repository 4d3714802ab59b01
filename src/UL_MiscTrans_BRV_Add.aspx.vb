' Server-side part of an ASP.NET page class. It binds markup controls to WithEvents fields and
' keeps helper objects and settings as page fields. ASP.NET builds a new page instance for each
' request, so every field initializer below runs again on each request, and the helper objects
' last only for that request. The initializers run in declaration order before the empty
' constructor body, which matters where one field reads another. WithEvents lets methods with
' Handles clauses attach to these controls' events.
Imports System.Data
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Math
Imports System.Web.UI.HtmlControls

Imports TTUtils.CommonUtils
Imports TTTran.VoucherNoRange
Imports TTUIBase.SWIFTBase
Imports TheBenefitsInterface
Imports TTUIBase.TTUIBase

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The field names must match the control IDs in the markup for ASP.NET to assign these fields.
    ''' Methods can then handle their ServerClick events through Handles clauses.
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
    Protected WithEvents TTNDAcctlsas As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTPrdID As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' Each input has a label with the same name plus a V prefix, such as VTTNCrAmt for TTNCrAmt.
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
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' As a WebControls.DropDownList, its items and selection are kept across postbacks through
    ''' view state by default.
    ''' </summary>
    Protected WithEvents CBOInstrTypCd As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOInstrTypCd As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOInstrTypCd As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTNInstrNo As Global.TTtext.FRW.TTtext
    Protected WithEvents LTTNInstrNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNInstrNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDrawnBnk As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTXTDrawnBnk As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTDrawnBnk As Global.TTtext.FRW.TTtext
    Protected WithEvents VTXTDrawnBnk As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTDrawnBr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTDrawnBr As Global.TTtext.FRW.TTtext
    Protected WithEvents VTXTDrawnBr As Global.System.Web.UI.WebControls.Label
    Protected WithEvents DTXTDrawnBr As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LTTDInstrDt_TEXT As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' This date control has no _TEXT suffix, but its L and V labels do, as in LTTDInstrDt_TEXT and
    ''' VTTDInstrDt_TEXT.
    ''' </summary>
    Protected WithEvents TTDInstrDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDInstrDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTCInstrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTCInstrAmt As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTCInstrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNChequeNo As Global.TTtext.FRW.TTtext
    Protected WithEvents LTTNChequeNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VTTNChequeNo As Global.System.Web.UI.WebControls.Label

#Region " Web Form Designer Generated Code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object
#End Region

#Region "Declarations FIELDS"
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Its initializer calls objUIFunctions, so this field must stay declared after objUIFunctions.
    ''' If it came first, FnGetDelimiter would be called on a field that is still Nothing and would
    ''' throw NullReferenceException while the page is being built.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so the value is well-formed XML even when no error text
    ''' has been set.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet

    ''' <summary>
    ''' Each New in this group builds its helper object on every request, whether or not that
    ''' request uses it.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial()
    Dim objSecurity As New WELNONO.SAM.ClsSecurity()
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until one is assigned and cannot be indexed
    ''' before then.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans_BRV
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler()
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip()
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder()
    Dim blnHasChildPage As Boolean = False 'Added for handling child view page
    ''' <summary>
    ''' The view and add page file names are kept as plain strings. Renaming either .aspx file means
    ''' changing the string here too, because nothing checks these names when the code is built.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_BRV_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_BRV_Add.aspx"
    Dim ObjDAL As New DAL_SAMCommon
#End Region

    ''' <summary>
    ''' The constructor body is empty. All setup shown in this class comes from the field
    ''' initializers, which run before this body.
    ''' </summary>
    Public Sub New()
    End Sub

End Class
End Namespace
