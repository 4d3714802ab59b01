' Declares the per-request state of a service-tax CPV add page: helper and data-access objects, a
' dataset, an XML error-message string, flags, and the names of the view page and of this page.
Imports System.Web.UI.WebControls
Imports System.xml
Imports System

Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' VB runs field initializers in declaration order, so objUIFunctions above exists before this
    ''' call fetches the separator.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Begins as an empty ERRMSG element.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Private StrXmlCaption As String
    Private StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Private objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Private objSecurity As New SAM.ClsSecurity
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until code assigns it.
    ''' </summary>
    Dim ColnEntVar() As Microsoft.VisualBasic.Collection
    Dim StrScrType As String
    Dim objOMan As New FAS.OM.OM_ServiceTaxTxnCPV
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''*****Page Variables Which Are To Be Changed From Page To Page Starts**********''
    Dim StrOpenPageName As String = "UL_ServiceTaxTxn_View.aspx"
    ''' <summary>
    ''' Names this page's own file, while StrOpenPageName names the view page.
    ''' </summary>
    Dim StrAddPageName As String = "UL_ServiceTaxTxn_AddCPV.aspx"
    ''*****Page Variables Which Are To Be Changed From Page To Page  Ends**********''
    Dim ObjDAL As New DAL_SAMCommon
End Class
End Namespace
