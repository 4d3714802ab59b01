' Holds the server-side state of an ASP.NET page: helper and data-access objects, a delimiter
' string, XML and dataset holders, error-message text and two page file names, plus protected
' WithEvents fields bound to the controls in the page markup. ASP.NET builds a new page instance
' for each request, so every object created with New here is built again on every request and
' lives only for that request.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page
    Dim objUIFunctions As New clsUIFunctions           'New object for UI Functions
    ''' <summary>
    ''' Field initializers run in declaration order, so objUIFunctions must stay declared above this
    ''' line; if it were moved below, it would still be Nothing when FnGetDelimiter is called and
    ''' the page would fail while being constructed.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so the field holds well-formed XML text rather than
    ''' Nothing before any message is assigned.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New FAS.OM.OM_MiscTrans
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim objEncoder As New FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' StrAddPageName matches this page's own file name, while StrOpenPageName names a different
    ''' page.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_IBTMiscTran_View.aspx"
    Dim StrAddPageName As String = "UL_IBTMiscTran_Add.aspx"

    ''' <summary>
    ''' ASP.NET fills these Protected WithEvents fields with the markup controls whose IDs match the
    ''' field names, and WithEvents lets methods attach to their events through Handles clauses. If
    ''' a field is renamed without renaming the control ID, the field stays Nothing.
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
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents VTTNCrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTTNDrAmt As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTAcctID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBrID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTBusnDt As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTFASTxnID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTGlHeadID As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTIBTNo As System.Web.UI.WebControls.Label
    Protected WithEvents VTXTPrdID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Placeholder field of the kind the Web Forms designer expects in a code-behind class; it
    ''' holds no data.
    ''' </summary>
    Private designerPlaceholderDeclaration As System.Object

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace
