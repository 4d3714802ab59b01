' Declares the server-side state of an ASP.NET page: WithEvents fields for the HTML and web
' controls in its markup, plus helper objects, a dataset, flags and page names created as the
' instance is built. No event handling or other logic appears here. The constructor and field
' initializers run afresh for every request, because ASP.NET builds a new page object each time.
Imports System.Xml
Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTWebFactory
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.FAS
Imports WELNONO.FAS.OM
Imports OM_FAS
Imports FAS
Imports DAL_FAS
Imports WELNONO.SAM
Imports System.Data.SqlClient
Imports System.Data
Namespace WELNONO
Partial Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The WithEvents fields let handlers attach through Handles clauses. Each field name must
    ''' match a control ID in the page markup, or ASP.NET leaves the field as Nothing.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton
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

    Private designerPlaceholderDeclaration As System.Object

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This reads from objUIFunctions, so it must stay declared after that field. VB runs field
    ''' initializers in textual order, and moving this line above objUIFunctions would call
    ''' FnGetDelimiter on Nothing. That call happens on every construction, once per request.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The value starts as an empty ERRMSG XML element rather than an empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overriding is off by default. Since each request gets a new instance, the flag returns to
    ''' False on every request unless code sets it.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As Data.DataSet
    Dim objAudTrl As New TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objOMan As New OM_MiscTrans_CRV
    Dim ActionTag As String
    Dim objErr As New TTErrorHandler.ErrorHandler
    Dim objTdll As New TTDeveloper.StrManip
    Dim objEncoder As New TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These are the view page and this add page's own file name, kept as plain strings.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add_CRV.aspx"
    Dim ObjDAL As New DAL_SAMCommon

    ''' <summary>
    ''' MyBase.New must come first. VB then runs every field initializer above, so all helper
    ''' objects exist before any page event fires.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class

End Namespace
