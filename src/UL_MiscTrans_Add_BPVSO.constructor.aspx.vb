Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Unlike the helpers assigned below, this one is created by its own field initializer, which
    ''' VB runs right after MyBase.New and before the rest of the constructor body.
    ''' </summary>
    Dim objEncoder As New TTDeveloper.Encoder

    ''' <summary>
    ''' The page's helpers, declared in its pieces without New, are made for each request.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        objUIFunctions = New clsUIFunctions
        ' This relies on objUIFunctions being created on the line above; moving that assignment
        ' below this one would make the call on Nothing and throw.
        StrSeperator = objUIFunctions.FnGetDelimiter("GetIt")
        dsXML = New DataSet
        StrErrMsg = "<ERRMSG></ERRMSG>"
        objAudTrl = New TTAuditTrail.DAL_AuditTrial
        objSecurity = New SAM.ClsSecurity
        ObjWELNONO = New DAL_WELNONO.clsWELNONO
        objXmlMsg = New TTXMLMessage.clsXMLMessage
        ObjOmMgr = New OM_MainPage
        objOMan = New OM_MiscTrans_BPVSO
        objErr = New TTErrorHandler.ErrorHandler
        objTdll = New TTDeveloper.StrManip
        StrOpenPageName = "UL_MiscTrans_View.aspx"
        StrAddPageName = "UL_MiscTrans_Add_BPVSO.aspx"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
