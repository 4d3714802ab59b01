' Declares the instance members of the UL_MiscTrans_Add_CPV page: the HTML buttons, XML, label and
' hidden-field controls, then the helper, security, audit, data-access and OM objects plus their
' page-state flags and names. Every `New` initializer here runs once per page instance, so each
' request builds its own set of these objects.
Imports TTDateWeb.TTControl
Imports WELNONO.DAL_WELNONO
Imports WELNONO.SAM
Imports WELNONO.FAS.RI.BSL
Imports WELNONO.FAS.Cmn.FrwCtrls
Imports WELNONO.FAS.Cmn.Tlbr
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTDateManip
Imports WELNONOFRW.FRW.TTNumeric
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTWebValidator
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports WELNONO.FAS.OM

Imports WELNONO.FAS.BSL


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared `WithEvents`, so event handlers can attach to these controls through `Handles`
    ''' clauses.
    ''' </summary>
    Protected WithEvents btnChildMnu As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHome As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnLogout As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnExit As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnHelp As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents Xml1 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Calls only the base constructor; VB runs the field initializers below right after
    ''' `MyBase.New`, inside this constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Field initializers run in textual order, so `objUIFunctions` must stay declared above this
    ''' line or the call would run on Nothing.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty `ERRMSG` XML element.
    ''' </summary>
    Dim StrErrMsg As String = "<ERRMSG></ERRMSG>"
    Dim blnAllowOverride As Boolean = False
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Dim ObjWELNONO As New DAL_WELNONO.clsWELNONO


    Dim objXmlMsg As New clsXMLMessage
    Dim ObjOmMgr As New OM_MainPage
    '' If the Forms are having multiple tabs, and you are required to display mandatory data replacements, 
    ' Declare colEntVar() as ColnEntVar(4) i.e. 0 to Number of tabs including Detail      
    Dim ColnEntVar() As Collection
    Dim StrScrType As String

    Dim objOMan As New OM_MiscTrans_CPV
    Dim ActionTag As String
#End Region

#Region "Object Declarations"
    Private objErr As New ErrorHandler
    Private objTdll As New StrManip
    Private objEncoder As New Encoder
#End Region

#Region "Page Variables"
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Name of the view page for this transaction.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    ''' <summary>
    ''' Holds this page's own file name, matching its path.
    ''' </summary>
    Dim StrAddPageName As String = "UL_MiscTrans_Add_CPV.aspx"
    Dim ObjDAL As New DAL_SAMCommon
#End Region
End Class
End Namespace
