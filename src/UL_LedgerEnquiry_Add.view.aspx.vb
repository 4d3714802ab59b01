Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

    '---------------------------------------------------------------------------
    '	FUNCTION: 	FnTTSelView
    '   DESCRIPTION : The View of the enquiry (ProcMainPgOpenAction): the entered ledger (GL head
    '                 or account), branches, product and dates go to the OM (FnFetchFrmDB,
    '                 evOprtnTag V), whose reply lists the postings in its table LEDGER. They are
    '                 shown in TTSFieldDtls and kept in Session("GrdValue") (Session("flg") 3),
    '                 which Page_Load binds again on the postbacks, as the selector screens do. A
    '                 refused enquiry shows the OM's message and no rows.
    '---------------------------------------------------------------------------
    Private Function FnTTSelView()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrString() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            Dim dsRtn As DataSet = Nothing
            objXmlMsg.FuncGetXMLString(ArrString(1), ColnEntVar, dsRtn, StrRtnErrMsg)
            objXmlMsg.FuncGetXMLString(ArrString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            If ArrString(0) <> "-1" Then
                Session.Remove("GrdValue")
                TTSFieldDtls.DataSource = Nothing
                lblQryResHead.Text = ""
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Function
            End If
            FnRetriveFromDs()
            Dim dsGrd As New DataSet
            If dsRtn.Tables.Contains(WELNONO.FAS.OM.OM_FASLedgerEnquiry.ResultTable) Then dsGrd.Tables.Add(dsRtn.Tables(WELNONO.FAS.OM.OM_FASLedgerEnquiry.ResultTable).Copy())
            Session("GrdValue") = dsGrd
            Session("flg") = 3
            TTSFieldDtls.DataSource = dsGrd
            lblQryResHead.Text = LTXTPGCaption.Text & ": " & If(CBOOption.SelectedItem.Value = "A", TXTAcctID.Text, TXTGLHeadID.Text & " " & DTXTGLHeadID.Text)
        Catch
            Throw
        End Try
    End Function

    ' A screen opened anew shows no rows of an enquiry made before (Session("GrdValue") is shared
    ' by the enquiry screens).
    Private Sub FnClearGrdValue(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        If Not IsPostBack Then Session.Remove("GrdValue")
    End Sub

End Class
End Namespace
