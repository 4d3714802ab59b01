' Declares the server-side state of an ASP.NET Web Forms page: the controls bound from its markup
' and the private helper objects and settings built for each page instance. Field initializers run
' in declaration order each time a page object is created, and Web Forms creates one per request,
' so none of this state carries over between requests. The constructor body is empty, so all setup
' happens in those initializers.
#Region "Imports"
Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
'***************
Imports System.Collections.ObjectModel
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports WELNONO.SAM.ClsSecurity
Imports WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

#End Region

Namespace WELNONO
    Partial Public Class UL_ReadyForEOD_Add
        Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub
        ''' <summary>
        ''' ASP.NET assigns each of these WithEvents fields the markup control whose id matches the
        ''' field name. Renaming a field without changing the matching id leaves the field Nothing
        ''' at run time.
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
        ''' Hidden inputs hold their values in the browser form, so data written to them on one
        ''' request is posted back on the next.
        ''' </summary>
        Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
        Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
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
        Protected WithEvents tdBusDt As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbModifiedBy As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbModifiedDate As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbRecStatus As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbRecModifiedStatus As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbUsrPnl As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbDatePnl As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbOprTag As System.Web.UI.HtmlControls.HtmlTableCell
        Protected WithEvents sbProcess As System.Web.UI.WebControls.Label
        Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDN_HDU_PK_ID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents HDN_URL As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents CBOFreq As System.Web.UI.WebControls.DropDownList
        Protected WithEvents DTXTBrID As System.Web.UI.WebControls.TextBox
        Protected WithEvents HDNOprBrID As System.Web.UI.HtmlControls.HtmlInputHidden
        Protected WithEvents LBLBusnsDt As System.Web.UI.WebControls.TextBox
        Protected WithEvents LCBOFreq As System.Web.UI.WebControls.Label
        Protected WithEvents LLBLBusnsDt As System.Web.UI.WebControls.Label
        Protected WithEvents LTXTBrID As System.Web.UI.WebControls.Label
        Protected WithEvents TTFTXTBrID As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents TXTBrID As TTtext.FRW.TTtext
        Protected WithEvents VCBOFreq As System.Web.UI.WebControls.Label
        Protected WithEvents VLBLBusnsDt As System.Web.UI.WebControls.Label
        Protected WithEvents VTXTBrID As System.Web.UI.WebControls.Label
        Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
        Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
        Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
        Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl

        'NOTE: The following placeholder declaration is required by the Web Form Designer.
        'Do not delete or move it.
        Private designerPlaceholderDeclaration As System.Object

#End Region

#Region " Private/Public Variables Declaration "
        ''' <summary>
        ''' This must stay above StrSeperator. Instance initializers run in textual order, so if
        ''' this line moved below the next one, objUIFunctions would still be Nothing when
        ''' FnGetDelimiter is called, and creating the page would throw a NullReferenceException.
        ''' </summary>
        Private objUIFunctions As clsUIFunctions = New clsUIFunctions  'Common UI Functions Class

        ''' <summary>
        ''' The delimiter is looked up with the key "GetIt" once per page instance rather than on
        ''' each use.
        ''' </summary>
        Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
        Private strlang As String
        Private dsXML As New DataSet
        ''' <summary>
        ''' Starts as an XML element with no content, so it is already well-formed XML before any
        ''' message text is placed inside it.
        ''' </summary>
        Private StrErrMsg As String = "<ERRMSG></ERRMSG>" 'Error Message to be stored in the hidden field.
        ''' <summary>
        ''' Stays False unless other code on the page sets it.
        ''' </summary>
        Private blnAllowOverride As Boolean = False
        Private StrRtnErrMsg As String  'Return Error message
        Private StrXmlCaption As String
        Private StrDetXmlSchema As String
        Private dsFlds As DataSet
        ''' <summary>
        ''' Each of these helpers is a new instance per page object, so they are not shared across
        ''' requests or users.
        ''' </summary>
        Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial     'Audit Trail Object
        Private objSecurity As New WELNONO.SAM.ClsSecurity   'Object for Security Mgmt 
        Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
        Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage  'XML Message class for Common Message Display
        Private ObjOmMgr As New OM_MainPage     'Object for Other Mgmt
        ''' <summary>
        ''' This array is Nothing until it is assigned, so code that reads it must check for that
        ''' first.
        ''' </summary>
        Private ColnEntVar() As Collection
        Private StrScrType As String

        ''' <summary>
        ''' The two ReadyForEOD objects are created alongside the framework helpers and, like them,
        ''' last only for the current request.
        ''' </summary>
        Private objOMan As New WELNONO.FAS.OM.OM_ReadyForEOD
        Private objDAL As New WELNONO.FAS.DAL.DAL_ReadyForEOD
        Private IsChildPage As Boolean
        Private ActionTag As String
        Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
        Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip  'To Split Textbox
        ''' <summary>
        ''' Defaults to False.
        ''' </summary>
        Private blnHasChildPage As Boolean = False
        ''' <summary>
        ''' These file names are hard-coded literals, so renaming either .aspx file means updating
        ''' the matching string here.
        ''' </summary>
        Private StrOpenPageName As String = "UL_ReadyForEOD_View.aspx"
        Private StrAddPageName As String = "UL_ReadyForEOD_Add.aspx"
#End Region

        ''' <summary>
        ''' Field initializers run inside this constructor before its empty body, so an exception
        ''' from any initializer, such as the delimiter lookup, appears while ASP.NET is creating
        ''' the page object. ASP.NET needs this public parameterless constructor to instantiate the
        ''' page.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class
End Namespace
