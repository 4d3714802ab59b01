' Declares a web form page class that holds the server controls of a transaction entry screen,
' along with the helper objects and state fields the page uses. The class body contains only field
' declarations and an empty InitializeComponent. Most input fields come as a group of controls
' that share a suffix and differ only by prefix. ASP.NET builds a new Page instance for each
' request, so every initializer here runs again on each postback and no field value carries over
' between requests.
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONO.DAL_WELNONO
Imports System.Data
Imports WELNONO.FAS.OM
Imports DAL_FAS
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.ScriptManager

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declaring these WithEvents lets handlers attach through Handles clauses. ASP.NET matches
    ''' each protected field to the markup control with the same ID, so renaming a field without
    ''' renaming its ID leaves the field Nothing.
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
    Protected WithEvents TTFTXTGlHeadID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNCrAmt As TTtext.FRW.TTtext
    Protected WithEvents TTNDrAmt As TTtext.FRW.TTtext
    ''' <summary>
    ''' From here each input field has its own group: an L label, a TXT text box, a B button, a DL
    ''' text box and a V label, all sharing one suffix such as TXTtrBrID.
    ''' </summary>
    Protected WithEvents LTXTtrBrID As System.Web.UI.WebControls.Label
    Protected WithEvents TXTtrBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTtrBrID As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTtrBrID As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTtrBrID As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTTrnACNo As System.Web.UI.WebControls.Label
    Protected WithEvents TXTTrnACNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTTrnACNo As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents DLTXTTrnACNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTTrnACNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQSlNo As System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQSlNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents BTXTCHQSlNo As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Not every group is complete. CHQSlNo has no DL box, and CHQNo and InFavour have no button.
    ''' Code that loops over prefixes must not assume all five controls exist.
    ''' </summary>
    Protected WithEvents VTXTCHQSlNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTCHQNo As System.Web.UI.WebControls.Label
    Protected WithEvents TXTCHQNo As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTCHQNo As System.Web.UI.WebControls.Label
    Protected WithEvents LTTDChqDt As System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The date is held in the TTDateWeb control and paired with the VTTDCHQDt_TEXT label, not with
    ''' a TXT-style group.
    ''' </summary>
    Protected WithEvents TTDCHQDt As TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents VTTDCHQDt_TEXT As System.Web.UI.WebControls.Label
    Protected WithEvents LTXTInFavour As System.Web.UI.WebControls.Label
    Protected WithEvents TXTInFavour As System.Web.UI.WebControls.TextBox
    Protected WithEvents VTXTInFavour As System.Web.UI.WebControls.Label
    Protected WithEvents TTNChquehAmt As TTtext.FRW.TTtext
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

    Private designerPlaceholderDeclaration As System.Object

    Dim objUIFunctions As New clsUIFunctions
    ''' <summary>
    ''' VB runs field initializers in declaration order, so objUIFunctions on the line above is
    ''' already constructed here. If this line moved above it, FnGetDelimiter would be called on
    ''' Nothing and the page would fail to construct.
    ''' </summary>
    Dim StrSeperator As String = objUIFunctions.FnGetDelimiter("GetIt")
    Dim strlang As String
    ''' <summary>
    ''' StrErrMsg starts as an empty ERRMSG element and blnAllowOverride starts False, so each
    ''' request begins with no errors and no override.
    ''' </summary>
    Dim dsXML As New DataSet : Dim StrErrMsg As String = "<ERRMSG></ERRMSG>" : Dim blnAllowOverride As Boolean = False : Dim StrRtnErrMsg As String
    Dim StrXmlCaption As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    Dim objAudTrl As New WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
    Dim objSecurity As New WELNONO.SAM.ClsSecurity
    Private ObjWELNONO As New DAL_WELNONO.clsWELNONO
    Dim objXmlMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage()

    Dim ObjOmMgr As New OM_MainPage

    Dim ColnEntVar() As Collection
    Dim StrScrType As String

    Dim objOMan As New FAS.OM.OM_MiscTrans_BPV
    Dim IsChildPage As Boolean
    Dim ActionTag As String

    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler()
    Private objTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objEncoder As New WELNONOFRW.FRW.TTDeveloper.Encoder
    Dim blnHasChildPage As Boolean = False
    ''' <summary>
    ''' These are page file names used as plain strings. StrAddPageName matches this page's own file
    ''' name, so both strings must be updated if either file is renamed.
    ''' </summary>
    Dim StrOpenPageName As String = "UL_MiscTrans_View.aspx"
    Dim StrAddPageName As String = "UL_MiscTrans_Add_BPV.aspx"
    Dim ObjDAL As New DAL_SAMCommon

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
End Class
End Namespace
