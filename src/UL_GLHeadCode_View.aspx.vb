' Declares the server-side references to a page's buttons, hidden inputs, XML controls, labels and
' table cells, plus the helper objects and default values the page starts each request with. All
' helper objects are created by field initializers when the page is constructed, and ASP.NET
' constructs a new page instance for each request, so none of this state carries over between
' requests. The constructor only calls the base Page constructor, and the field initializers then
' run in declaration order.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONO.FAS
Imports WELNONOFrw
Imports System.Data
Imports System.Web
Imports System.Xml
Imports WELNONO.FAS.OM
Imports WELNONO
#End Region

Namespace WELNONO
Partial Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The Placeholder declaration below is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Controls"


    ''' <summary>
    ''' These Protected WithEvents fields receive the markup controls whose IDs match their names,
    ''' and WithEvents lets handlers bind to their events with Handles clauses.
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
    ''' <summary>
    ''' HtmlInputHidden values round-trip through the browser, so these fields carry data across
    ''' postbacks that the per-request fields below cannot keep.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Hdnxml As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdndt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As System.Web.UI.HtmlControls.HtmlTableCell

#End Region

#Region "Variables"
    ''' <summary>
    ''' Each of these objects is created anew whenever the page instance is constructed, so nothing
    ''' assigned to them persists into a later request.
    ''' </summary>
    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim objOMan As New OM_GLHeadCode
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This initializer calls objUIFunctions, so it must stay below that field's declaration, or
    ''' objUIFunctions would still be Nothing when it runs.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' The error message starts as an empty ERRMSG element instead of an empty string.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrXmlCaption As String
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_GLHeadCode_View.aspx"
    Dim StrAddPageName As String = "UL_GLHeadCode_Add.aspx"
#End Region

    ''' <summary>
    ''' VB runs the field initializers above right after this MyBase.New() call, before any later
    ''' statement in the constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace
