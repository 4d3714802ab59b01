' Declares the state of a partial web page class: helper objects created for each page instance, a
' delimiter fetched during construction, an initially empty error-message XML string, two flags
' starting False, and two page names.
Imports System.Data
Imports System.Web
Imports TTDateWeb.TTControl
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Diagnostics

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page
#Region "declarations"

    Private designerPlaceholderDeclaration As System.Object
    Private objUIFunctions As clsUIFunctions = New clsUIFunctions()
    ''' <summary>
    ''' Field initializers run in declaration order, so objUIFunctions must stay above this line;
    ''' moving it below would leave it Nothing here and raise a NullReferenceException.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    Dim ColnEntVar() As Collection
    Dim objOMan As New WELNONO.FAS.OM.OM_MiscTrans_CRVSO
    Dim ActionTag As String
    Dim objErr As New ErrorHandler
    Dim objTdll As New StrManip
    Dim objEncoder As New Encoder
    Dim blnHasChildPage As Boolean = False
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add_CRVSO.aspx"
    Dim ObjDAL As New DAL_SAMCommon

#End Region

    ''' <summary>
    ''' Although the body is empty, creating the page still runs the field initializers above.
    ''' </summary>
    Public Sub New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

End Class
End Namespace
