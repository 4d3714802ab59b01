' Holds the code-behind state of an ASP.NET page as a partial class. Each request creates a new
' page instance, which builds new helper objects through field initializers and loads the
' delimiter from the UI helper. The WithEvents fields are bound to the markup's server controls by
' matching ID, so the names must match the .aspx file.
#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Data.SqlClient

Imports com.eldaVo.Components
Imports com.eldaVo.FAS.SES
Imports com.eldaVo.FAS.DAL
Imports com.eldaVo.FRW.DAL
Imports com.eldaVo.FRW.DAT
Imports com.eldaVo.FRW.COM
Imports WELNONO.FAS.Components
Imports Components
Imports System.Web.Script.Serialization
Imports OM

#End Region
Namespace WELNONO


Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page


    ' All the Dll declarations go here in this section
    Private objTdll As New Global.WELNONOFRW.FRW.TTDeveloper.StrManip
    ''' <summary>
    ''' The Global prefix makes the name resolve from the root namespace. Without it, the name could
    ''' bind to a same-named namespace nested inside WELNONO, where this class lives.
    ''' </summary>
    Private objOMan As New Global.WELNONO.FAS.OM.OM_MiscTrans
    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' Field initializers run in declaration order, so objUIFunctions must stay declared above this
    ''' line. If the two lines were swapped, the call would run on a Nothing reference while the
    ''' page is being constructed.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")

    Dim strlang As String
    ''' <summary>
    ''' Starts as an empty DataSet rather than Nothing, so code can add tables to it without
    ''' creating one first.
    ''' </summary>
    Dim dsXML As New DataSet
    ''' <summary>
    ''' Starts as an empty ERRMSG element, so it is valid XML before any message text is added.
    ''' </summary>
    Private StrErrMsg As String = "<ERRMSG></ERRMSG>"
    ''' <summary>
    ''' Overrides are off unless code later sets this to True.
    ''' </summary>
    Dim blnAllowOverride As Boolean = False
    Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String

    ''' <summary>
    ''' Unlike dsXML, this has no initializer and stays Nothing until it is assigned.
    ''' </summary>
    Private dsFlds As DataSet

    'begin imports from master

    Private objAudTrl As New Global.WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial

    Private objSecurity As New Global.WELNONO.SAM.ClsSecurity

    Private ObjWELNONO As New Global.WELNONO.DAL_WELNONO.clsWELNONO
    Private objXmlMsg As New Global.WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

    Private ObjOmMgr As New OM_MainPage
    ''' <summary>
    ''' Only the array variable is declared, so it stays Nothing until it is sized with ReDim or
    ''' assigned.
    ''' </summary>
    Private ColnEntVar() As Collection

    Private StrScrType As String

    Private objErr As New Global.WELNONOFRW.FRW.TTErrorHandler.ErrorHandler

    ' for child menu
    Private IsChildPage As Boolean
    Private objEncoder As New Global.WELNONOFRW.FRW.TTDeveloper.Encoder
    Private blnHasChildPage As Boolean = False
    ''' <summary>
    ''' Matches this page's own file name.
    ''' </summary>
    Private StrOpenPageName As String = "UL_IBTMiscTran_View.aspx"
    Private StrAddPageName As String = "UL_IBTMiscTran_Add.aspx"

    ''' <summary>
    ''' Only calls the base Page constructor; all setup comes from the field initializers above.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    ''' <summary>
    ''' Protected lets the page class generated from the markup assign these controls. WithEvents
    ''' allows Handles clauses on their events.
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
    ''' Hidden inputs keep their values across postbacks because the browser posts them back with
    ''' the form.
    ''' </summary>
    Protected WithEvents HDNCommon As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHdnErrMsg As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents txtGetIt As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btnToolHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents VVLBValueDt As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl


    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'DO NOT MOVE OR REMOVE IT.
    Private designerPlaceholderDeclaration As System.Object

#End Region

#Region "Page key change event"

#End Region

#Region "Navigation"


#End Region

End Class
End Namespace
