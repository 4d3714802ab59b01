Imports System.Data.SqlClient
Imports System.Web
Imports System.Xml


Imports WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
Imports WELNONOFRW.FRW.TTDeveloper


Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ASP.NET creates a new page instance for every request, so this object and the other New
    ''' fields are rebuilt on each request and are not shared between users or postbacks. Anything
    ''' that must survive a postback has to be kept outside these fields.
    ''' </summary>
    Dim ObjOmMgr As New OM_MainPage
    ' Declaration for Design(Page specific)files

    Private objOMan As New WELNONO.FAS.OM.OM_ServiceTaxTxn

    '================================================================================
    '''' Declaration for FRAME WORK files

    Dim objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    '==============COMMON DECLARATION===============================================================
    Dim objTdll As New StrManip
    Dim objEncoder As New Encoder
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' This initializer calls objUIFunctions, so that field must stay declared above this one.
    ''' Field initializers run in textual order, and moving this line up would hit a Nothing
    ''' reference when the page is constructed. The value is fetched once for each page instance.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    '================================================================================
    'Audit Trail variables declaration

    '================================================================================
    Dim dsXML As New DataSet
    ''' <summary>
    ''' This resets to False on every request because the page object is recreated each time.
    ''' </summary>
    Dim blnHasChildPage As Boolean = False ' //To Check Whether Page has Child Pager
    ''' <summary>
    ''' This starts as an empty ERRMSG element, so the string is well-formed XML before any message
    ''' is put in it.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' These are bare file names without a folder path.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_ServiceTaxTxn_View.aspx"
    Dim StrAddPageName As String = "UL_ServiceTaxTxn_Add.aspx"
#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    '------------------------Rules--------------------------------
    '(1)Develop code so that it can be accessible by  all other programmers
    '(2)Make comments minimum 5 lines ,included with | sign in the beginning
    '(3)Function or modulename and relavent comment should match in Capital letters
    '(4)Individual comments for each decision and datastructure
    '(5)Naming conventions to be used in declaration and code would be followed strictly
    '(6)As far as possible use System Functions
    '(7)The programmar should clean up  any data structures it uses : It should
    '   be programmed under the assumption it would be called again.
    '(8)No modification of program code is allowed only variables and datatypes can be
    '   modified.
    '(9)Any modification should have name of programmar,date of modifications.
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    ''' <summary>
    ''' These framework objects are constructed with the page even on requests that never call them.
    ''' </summary>
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Dim ObjDAL As New DAL_SAMCommon
    ''' <summary>
    ''' Like the other flags, this resets to False on every request, so a True value set during one
    ''' request does not carry over to the next.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False

#End Region
End Class

End Namespace
