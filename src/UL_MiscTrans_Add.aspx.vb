' Code-behind page class that declares the state and server controls of an add screen, with no
' logic beyond construction. ASP.NET creates a fresh instance for each request. Each construction
' runs the field initializers in declaration order, after the base Page constructor. That builds
' the helper objects, reads a delimiter and sets up empty datasets and message strings. The
' Protected WithEvents fields are bound to the markup's controls by matching ID.
Option Explicit On
Option Strict On
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.DAL

Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient

Namespace WELNONO
    Partial Public Class UL_MiscTrans_Add
        Inherits System.Web.UI.Page
        Private objUIFunctions As New clsUIFunctions
        ''' <summary>
        ''' Must stay below objUIFunctions, because VB runs field initializers in textual order.
        ''' Moved above it, objUIFunctions would still be Nothing and construction would throw a
        ''' NullReferenceException before any page event runs.
        ''' </summary>
        Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

        Dim strlang As String
        ''' <summary>
        ''' Created empty on every request, so nothing loaded into it survives a postback unless it
        ''' is rebuilt or kept elsewhere.
        ''' </summary>
        Private dsXML As DataSet = New DataSet
        Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
        Dim blnAllowOverride As Boolean = False
        ''' <summary>
        ''' All three strings start as Nothing rather than empty, so code reading them must allow
        ''' for Nothing until they are assigned.
        ''' </summary>
        Private StrRtnErrMsg, StrXmlCaption, StrDetXmlSchema As String
        ''' <summary>
        ''' Left as Nothing until some code assigns a DataSet, unlike dsXML, which is instantiated
        ''' up front.
        ''' </summary>
        Private dsFlds As DataSet

        ''' <summary>
        ''' These helpers are instance fields, so each request gets its own objects and no request
        ''' shares them through these fields.
        ''' </summary>
        Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
        Private objSecurity As New SAM.ClsSecurity
        Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
        Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
        Dim ObjOmMgr As New OM_MainPage
        ''' <summary>
        ''' Declared without bounds, so the array is Nothing until it is assigned or ReDim'd;
        ''' indexing it first throws.
        ''' </summary>
        Private ColnEntVar() As Collection

#Region "Screen Declaration Part "
        Dim StrScrType As String
        Dim objOMan As New FAS.OM.OM_MiscTrans
        Dim IsChildPage As Boolean
        Dim ActionTag As String

        Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
        Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
        Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

        Dim blnHasChildPage As Boolean = False 'to change a child page as GrdView page.

        Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
        Dim StrAddPageName As String = "UL_MiscTrans_Add.aspx"

        ''' <summary>
        ''' Each field name must match a control ID in the markup so ASP.NET can wire the control
        ''' into it. WithEvents lets handlers use Handles clauses. Renaming a field or ID breaks the
        ''' binding, and the field stays Nothing.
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
        ''' The custom TTtext control is declared like the built-in controls and binds to the
        ''' markup's TXTPrdID element the same way.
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
        ''' Declared as a server TextBox rather than a Label despite its name, so its value posts
        ''' back with the form.
        ''' </summary>
        Protected WithEvents lblfilename As System.Web.UI.WebControls.TextBox

        Protected WithEvents userrole As System.Web.UI.WebControls.Label
        Protected WithEvents attachment_tr As System.Web.UI.HtmlControls.HtmlTableRow
        Protected WithEvents attach As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents lblattach As System.Web.UI.WebControls.Label
        Protected WithEvents attach_div As System.Web.UI.HtmlControls.HtmlGenericControl
        Protected WithEvents user_id As System.Web.UI.WebControls.Label


#End Region

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        'NOTE: The following placeholder declaration is required by the Web Form Designer.
        'Do not delete or move it.
        Private designerPlaceholderDeclaration As System.Object

        ''' <summary>
        ''' VB inserts the field initializers right after this MyBase.New call, so every New object
        ''' declared above is built here.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

#End Region

    End Class
End Namespace
