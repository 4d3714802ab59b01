' Declares the server-side controls of a bulk CRV miscellaneous-transaction page, together with
' the helper, data-access and state objects that each page instance creates for itself. The only
' executable code is in the field initializers and the constructor. The initializers run in
' declaration order when the page is constructed, so any field whose initializer calls another
' field depends on that field being declared above it.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTCurrency
Imports WELNONOFRW.FRW.TTConst
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The WithEvents modifier lets page methods bind to these buttons' server events through
    ''' Handles clauses.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnParent As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' The HtmlInputHidden fields post their values back with the form, so they hold state across
    ''' round trips without using view state.
    ''' </summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' The three TTtext fields are the editable inputs. Each one has a matching V-prefixed Label
    ''' further down.
    ''' </summary>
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
    Protected WithEvents HDNQryVUAcronym As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Each DropDownList is declared with two labels, one prefixed L and one prefixed V.
    ''' </summary>
    Protected WithEvents CBOPreAdvpay As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOPreAdvpay As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOPreAdvpay As Global.System.Web.UI.WebControls.Label
    Protected WithEvents CBOEMI As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LCBOEMI As Global.System.Web.UI.WebControls.Label
    Protected WithEvents VCBOEMI As Global.System.Web.UI.WebControls.Label

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' This field must stay above StrSeperator, because that field's initializer calls it. If the
    ''' order were reversed, objUIFunctions would still be Nothing when StrSeperator is initialized,
    ''' and the call would throw a NullReferenceException.
    ''' </summary>
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' The delimiter is resolved once for each page instance, when the page is constructed.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Private strlang As String
    Private dsXML As New DataSet()
    ''' <summary>
    ''' The error message starts as an empty ERRMSG element rather than Nothing, so it is already
    ''' well-formed XML before anything is appended to it.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overriding is disallowed until something sets this flag to True.
    ''' </summary>
    Private blnAllowOverride As Boolean = False
    Private StrRtnErrMsg As String
    Private StrXmlCaption As String
    Private StrDetXmlSchema As String
    Private dsFlds As DataSet
    Private objAudTrl As New DAL_AuditTrial
    Private objSecurity As New SAM.ClsSecurity
    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New clsXMLMessage
    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' This Collection array stays Nothing until it is assigned, so it must be sized before any
    ''' element is used.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Private StrScrType As String
    Private objOMan As New FAS.OM.OM_MiscTrans_CRV_bulk
    Private IsChildPage As Boolean
    Private ActionTag As String
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objTdll As New StrManip
    Private objEncoder As New Encoder
    ''' <summary>
    ''' The child-page flag defaults to False. The two page names are fixed file names of sibling
    ''' pages.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add_CRV.aspx"
    ''' <summary>
    ''' Like the other New-initialized helpers, this data-access object is created fresh on every
    ''' request, because the page instance is rebuilt each time.
    ''' </summary>
    Private ObjDAL As New DAL_SAMCommon

    ''' <summary>
    ''' The field initializers above run inside this constructor, immediately after MyBase.New
    ''' returns.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub


#End Region

End Class
End Namespace
