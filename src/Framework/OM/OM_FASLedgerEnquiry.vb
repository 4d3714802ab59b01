Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_FASLedgerEnquiry
    '   DESCRIPTION : OM of the ledger enquiry screen (UL_LedgerEnquiry_Add). TBLCONTROL.Option
    '                 (list OPT) chooses the ledger: G a GL head (GLHeadID, which must exist), A an
    '                 account (AcctID, which must have postings). Its View lists that ledger's
    '                 postings from ValDt (empty: from the first) to AvalDt (the business date when
    '                 the page opens) of branch BrID and product PrdID (empty: any) into the table
    '                 LEDGER, with their totals. The branches (BrID, OprtngBrID) and the product
    '                 must exist; the dates must be dates, in order. The D... fields show the names.
    '                 Choosing the option shows its field and hides the other (client tasks
    '                 TskGLEnqVisible/TskACEnqHide, TskACEnqVisible/TskGLEnqHide).
    '---------------------------------------------------------------------------
    Public Class OM_FASLedgerEnquiry
        Inherits OM_PostingEnquiry

        Private Const FldTable As String = "FAS_tYearTrans"
        Public Const ResultTable As String = "LEDGER"

        Public Sub New()
            MyBase.New()
            FnDefault(FldTable, "BrID", "evBrId")
            FnDefault(FldTable, "DBrID", "evBrName")
            FnDefault(FldTable, "OprtngBrID", "evBrId")
            FnDefault(FldTable, "DOprtngBrID", "evBrName")
            FnDefault(FldTable, "AvalDt", "evBusnsDt")
            FnServeList("OPT")
        End Sub

        ' The page opens on the GL head ledger.
        Protected Overrides Function FnPageInit() As String
            MyBase.FnPageInit()
            If DsFlds.Tables.Contains("TBLCONTROL") AndAlso FnDsRow("TBLCONTROL").FnText("Option") = "" Then FnSetCell(FnDsRow0("TBLCONTROL"), "Option", "G")
            FnSetOptionTasks()
            Return "-1"
        End Function

        ' The option chosen: its field is shown, the other one hidden and cleared.
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            If CtlName <> "CBOOption" OrElse Not DsFlds.Tables.Contains(FldTable) Then Return "-1"
            Dim drFld As DataRow = FnDsRow0(FldTable)
            If FnDsRow("TBLCONTROL").FnText("Option") = "A" Then
                FnSetCell(drFld, "GLHeadID", "")
                FnSetCell(drFld, "DGLHeadID", "")
            Else
                FnSetCell(drFld, "AcctID", "")
                FnSetCell(drFld, "DAcctID", "")
            End If
            FnSetOptionTasks()
            Return "-1"
        End Function

        Private Sub FnSetOptionTasks()
            FnSetEntVar("evTaskName", If(FnDsRow("TBLCONTROL").FnText("Option") = "A", "TskGLEnqHide|TskACEnqVisible", "TskACEnqHide|TskGLEnqVisible"))
        End Sub

        Protected Overrides Function FnEnquire() As String
            Dim objFld As OMRow = FnDsRow(FldTable)
            Dim blnAcct As Boolean = FnDsRow("TBLCONTROL").FnText("Option") = "A"
            Dim StrHead As String = objFld.FnText("GLHeadID")
            Dim StrAcct As String = objFld.FnText("AcctID")
            If blnAcct Then
                If StrAcct = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("AcctID"))
                If objDb.FnExecScalar("SELECT 1 FROM INT_tMiscTxnDet WHERE AcctID = @p0", StrAcct) Is Nothing Then Return FnMsg("OM002", "VALIDATIONS", StrAcct)
                StrHead = ""
            Else
                If StrHead = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("GLHeadID"))
                If Not FnHeadExists(StrHead) Then Return FnMsg("OM002", "VALIDATIONS", StrHead)
                StrAcct = ""
            End If
            For Each StrCol As String In New String() {"BrID", "OprtngBrID"}
                If objFld.FnText(StrCol) <> "" AndAlso FnBrName(objFld.FnText(StrCol)) = "" Then Return FnMsg("OMGLE02", "VALIDATIONS", objFld.FnText(StrCol))
            Next
            Dim StrPrd As String = objFld.FnText("PrdID")
            Dim StrPrdName As String = FnName("SELECT PrdName FROM SAM_tProduct WHERE PrdId = @p0", StrPrd)
            If StrPrd <> "" AndAlso StrPrdName = "" Then Return FnMsg("OMLED01", "VALIDATIONS", StrPrd)

            Dim dtFrom As Date? = Nothing, dtTo As Date?
            Dim dtVal As Date
            If objFld.FnText("ValDt") <> "" Then
                If Not FnDate(objFld.FnText("ValDt"), dtVal) Then Return FnMsg("OMGLE03", "VALIDATIONS", FnCaption("ValDt"), Global_asax.DateFormat)
                dtFrom = dtVal
            End If
            If Not FnDate(objFld.FnText("AvalDt"), dtVal) Then Return FnMsg("OMGLE03", "VALIDATIONS", FnCaption("AvalDt"), Global_asax.DateFormat)
            dtTo = dtVal
            If dtFrom.HasValue AndAlso dtFrom.Value > dtTo.Value Then Return FnMsg("OMGLE04", "VALIDATIONS", objFld.FnText("ValDt"), objFld.FnText("AvalDt"))

            Dim drFld As DataRow = FnDsRow0(FldTable)
            FnSetCell(drFld, "DGLHeadID", FnHeadName(StrHead))
            FnSetCell(drFld, "DBrID", FnBrName(objFld.FnText("BrID")))
            FnSetCell(drFld, "DOprtngBrID", FnBrName(objFld.FnText("OprtngBrID")))
            FnSetCell(drFld, "DPrdID", StrPrdName)
            FnPutResult(ResultTable, FnPostings(StrHead, StrHead, StrAcct, objFld.FnText("BrID"), StrPrd, dtFrom, dtTo))
            FnSetOptionTasks()
            Return "-1"
        End Function

    End Class

End Namespace
