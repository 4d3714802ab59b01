' Declares the server-side controls and per-instance helper objects for an ASP.NET page that
' inherits System.Web.UI.Page. Several form fields come as groups sharing one name suffix: a
' caption Label, an input (TextBox, custom text control or date control), sometimes a button and a
' second TextBox, and a further Label. Helpers and state flags are built by field initializers,
' which run in declaration order right after the base Page constructor inside New. ASP.NET creates
' a fresh page object for each request, so these objects and flags start over on every request.
Imports System.Data.SqlClient
Imports System.Xml
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTXMLDAL
Imports System.Web.UI
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' WithEvents lets handlers attach to these controls through Handles clauses; the page
    ''' framework fills each field from the markup control whose ID matches the field name.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTFASTxnID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGlHeadID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As Global.TTtext.FRW.TTtext
    ''' <summary>
    ''' Each group below shares one suffix across its controls, so renaming a markup ID means
    ''' renaming the matching field here, or the field stays Nothing at run time.
    ''' </summary>
    Protected WithEvents LTXTtrBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTtrBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTtrBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTtrBrID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTtrBrID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTrnACNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTTrnACNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTTrnACNo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTTrnACNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTTrnACNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQSlNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQSlNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTCHQSlNo As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents VTXTCHQSlNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQNo As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTCHQNo As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTTDChqDt As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The date input is a custom control, not a TextBox; its companion Label carries the suffix
    ''' _TEXT.
    ''' </summary>
    Protected WithEvents TTDCHQDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDCHQDt_TEXT As Global.System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInFavour As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TXTInFavour As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTInFavour As Global.System.Web.UI.WebControls.Label
    Protected WithEvents TTNChquehAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTAcctID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTBrID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTFASTxnID As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTGlHeadID As Global.TTtext.FRW.TTtext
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
    ''' <summary>
    ''' A hidden input round-trips its value through the posted form, so it keeps state across
    ''' postbacks without view state.
    ''' </summary>
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents lblfilename As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents userrole As Global.System.Web.UI.WebControls.Label

    Private designerPlaceholderDeclaration As System.Object

    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Initializers run top to bottom, and this one calls a method on objUIFunctions; if the
    ''' declaration on the line above moved below this one, the call would hit Nothing and page
    ''' construction would throw.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than Nothing, so it is well-formed XML from the
    ''' moment the page is built.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Override is off by default and begins False again on each request.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Each New here builds a separate instance per page object, so nothing in these helpers is
    ''' shared between requests through these fields.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    '******** Used For Security ********
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage()
    ''' <summary>
    ''' Declared as an array of Collection with no size, so it is Nothing until assigned.
    ''' </summary>
    Dim ColnEntVar As Collection()
    Dim StrScrType As String
    Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans_BPVRO
    ''' <summary>
    ''' Both child-page flags default to False unless later code sets them.
    ''' </summary>
    Dim IsChildPage As Boolean
    Private ActionTag As String
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Page names are held as plain strings; renaming either .aspx file means updating these
    ''' values.
    ''' </summary>
    Private StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Private StrAddPageName As String = "UL_MiscTrans_Add_BPVRO.aspx"
    Private ObjDAL As New DAL_SAMCommon

    Dim strmnuid As String

    ''' <summary>
    ''' The field initializers above run after MyBase.New, in textual order, so every helper object
    ''' exists once the constructor returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace
