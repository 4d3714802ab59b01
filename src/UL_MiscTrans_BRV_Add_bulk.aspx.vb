' A web page class that holds only page-level state: helper objects created when the page is
' constructed, a delimiter fetched once, an empty error message element, two page file names and
' several flags and strings left unset. Its constructor just calls the base constructor and
' InitializeComponent is empty, so no shown method reads or changes these fields.
Imports System.Data
Imports System.Data.SqlClient
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.SAM.ClsSecurity
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports WELNONO.FAS.OM.OM_MiscTrans_BRV_bulk
Imports WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONOFRW.FRW.TTDeveloper.Encoder
Imports WELNONO.FAC
Imports WELNONO.SACommon
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

    Private designerPlaceholderDeclaration As System.Object

    Private objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Field initializers run in declaration order, so objUIFunctions must stay declared above this
    ''' line, or this call would run on Nothing.
    ''' </summary>
    Private StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an ERRMSG element with no content.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"

    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Declared without a size, so it stays Nothing until assigned.
    ''' </summary>
    Dim ColnEntVar() As Collection
    Dim StrScrType As String
    Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans_BRV_bulk
    Dim IsChildPage As Boolean
    Dim ActionTag As String
    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Dim objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Dim objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder

    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_MiscTrans_BRV_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_BRV_Add.aspx"
    Dim ObjDAL As DAL_SAMCommon = New DAL_SAMCommon

    ''' <summary>
    ''' Running the base constructor also runs every field initializer above, so each page instance
    ''' gets its own helper objects.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
