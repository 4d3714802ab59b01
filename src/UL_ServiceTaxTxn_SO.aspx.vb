' Holds the page-level state of a transaction web page. This includes references to its text
' boxes, labels and hidden fields, and helper objects for UI functions, audit trail, security,
' error handling, XML messages and data access. It also names the view and add pages. Every field
' is set up when a page instance is built, because field initializers run inside the constructor,
' after the base Page constructor and in the order they appear.
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports Microsoft.VisualBasic
Imports System.Exception
Imports System.Math
Imports System.EventArgs
Imports System
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports WELNONOFRW
Imports OM
Imports Core
Imports TableConst
Imports Microsoft.ApplicationBlocks.Data
Imports System.Text
Imports WELNONO.DAL_WELNONO
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.DAL
Imports TTRegistration
#End Region

Namespace WELNONO

Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

#Region "INCLUDES"
    Dim objUIFunctions As New clsUIFunctions
#End Region

#Region "Page Variable Declaration"
    ''' <summary>
    ''' Relies on objUIFunctions already being created, since initializers run top to bottom; moving
    ''' this declaration above that one would call FnGetDelimiter on Nothing.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As DataSet = New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so it is well-formed XML even before any error text is
    ''' added.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
#End Region


#Region " Controls "
    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses,
    ''' and ASP.NET fills the protected fields from the markup controls with the same ID.
    ''' </summary>
    Protected WithEvents TXTAcctID As TTtext.FRW.TTtext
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
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents HDNQryVUAcronym As System.Web.UI.HtmlControls.HtmlInputHidden
#End Region

#Region " Web Form Designer Generated Code "

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Audit Trail Creation Object"
    Dim objAudTrl As New FRW.TTAuditTrail.DAL_AuditTrial
    'Security
    Dim objSecurity As New SAM.ClsSecurity()
#End Region

#Region "Object Creation"
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
#End Region

#Region "Page Variable Declaration"
    ''' <summary>
    ''' Not created here, so it stays Nothing until assigned, and using it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Dim dsFlds As DataSet
    Dim StrDetXmlSchema As String
    Dim StrXmlCaption As String
    Private StrRtnErrMsg As String
#End Region

#Region "Declaring Class Instances"

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is sized with ReDim or assigned.
    ''' </summary>
    Dim ColnEntVar() As Microsoft.VisualBasic.Collection
    Dim StrScrType As String
    Dim objOMan As New OM_ServiceTaxTxn_SO

    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler

#End Region

    Dim objTdll As New FRW.TTDeveloper.StrManip
    Dim objEncoder As New FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_ServiceTaxTxn_View.aspx"
    Dim StrAddPageName As String = "UL_ServiceTaxTxn_Add_SO.aspx"
    Dim ObjDAL As New DAL_SAMCommon

    ''' <summary>
    ''' Calls the Page constructor first, and the field initializers above run right after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class

End Namespace
