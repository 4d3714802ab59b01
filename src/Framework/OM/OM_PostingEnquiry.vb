Imports System.Globalization

Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_PostingEnquiry
    '   DESCRIPTION : Common part of the enquiry screens' OMs (GL enquiry, ledger enquiry). An
    '                 enquiry keeps no record: V (the screen's View) lists the postings that the
    '                 voucher screens saved (INT_tMiscTxnHdr/Det; drafts and rejected vouchers are
    '                 left out) into a result table of the reply's dataset, its last row the totals
    '                 (Narration "Total"); Z, L and an empty tag do nothing; the rest is refused.
    '                 Dates are text in Global_asax.DateFormat; a line's date is its ValueDt, else
    '                 its voucher's BusnDt.
    '---------------------------------------------------------------------------
    Public MustInherit Class OM_PostingEnquiry
        Inherits OM_Base

        Protected Shared ReadOnly arrResultCols() As String = {"GLHeadID", "AcctID", "BrID", "ValueDt", "FASTxnID", "VchType", "TxnType", "Narration", "DrAmt", "CrAmt"}

        ' The enquiry of the screen (V): fills the result table; "-1" or the code of the message that refused it.
        Protected MustOverride Function FnEnquire() As String

        Protected Overrides Function FnDoOprtn() As String
            Select Case Left(UCase(Trim(FnEntVar("evOprtnTag"))), 1)
                Case "V"
                    Return FnEnquire()
                Case "", "Z", "L"
                    Return "-1"
                Case Else
                    Return FnMsg("OM012", "VALIDATIONS")
            End Select
        End Function

        ' A date typed as Global_asax.DateFormat; False when the text is no such date.
        Protected Shared Function FnDate(ByVal StrText As String, ByRef dtValue As Date) As Boolean
            Return Date.TryParseExact(Trim(StrText), Global_asax.DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue)
        End Function

        ' The postings of GL heads StrHeadFrom to StrHeadTo (all when both are empty) on account
        ' StrAcct, branch StrBr and product StrPrd (each: any when empty), dated dtFrom to dtTo
        ' (Nothing: open), in date order.
        Protected Function FnPostings(ByVal StrHeadFrom As String, ByVal StrHeadTo As String, ByVal StrAcct As String, ByVal StrBr As String, ByVal StrPrd As String, ByVal dtFrom As Date?, ByVal dtTo As Date?) As List(Of OMRow)
            Dim StrSql As String = "SELECT d.GlHeadID AS GLHeadID, d.AcctID, d.BrID, IFNULL(NULLIF(d.ValueDt, ''), h.BusnDt) AS ValueDt, d.FASTxnID, h.VchType, d.TxnType, d.Narration, IFNULL(d.DrAmt, 0) AS DrAmt, IFNULL(d.CrAmt, 0) AS CrAmt, d.SlNo " & _
                "FROM INT_tMiscTxnDet d JOIN INT_tMiscTxnHdr h ON h.FASTxnID = d.FASTxnID " & _
                "WHERE IFNULL(h.RecStatus, '') NOT IN ('F', 'R') " & _
                "AND (@p0 = '' OR d.GlHeadID >= @p0) AND (@p1 = '' OR d.GlHeadID <= @p1) " & _
                "AND (@p2 = '' OR d.AcctID = @p2) AND (@p3 = '' OR d.BrID = @p3) AND (@p4 = '' OR d.PrdID = @p4)"
            Dim objRows As New List(Of OMRow)
            For Each dr As DataRow In objDb.FnGetDataSet(StrSql, StrHeadFrom, StrHeadTo, StrAcct, StrBr, StrPrd).Tables(0).Rows
                Dim dtPost As Date
                If Not FnDate(FnStr(dr("ValueDt")), dtPost) Then Continue For
                If dtFrom.HasValue AndAlso dtPost < dtFrom.Value Then Continue For
                If dtTo.HasValue AndAlso dtPost > dtTo.Value Then Continue For
                Dim objRow As OMRow = FnRowOf(dr)
                objRow("SortDt") = dtPost
                objRows.Add(objRow)
            Next
            objRows.Sort(Function(a, b)
                             Dim intCmp As Integer = Date.Compare(CDate(a("SortDt")), CDate(b("SortDt")))
                             If intCmp = 0 Then intCmp = String.CompareOrdinal(a.FnText("FASTxnID"), b.FnText("FASTxnID"))
                             If intCmp = 0 Then intCmp = a.FnNum("SlNo").CompareTo(b.FnNum("SlNo"))
                             Return intCmp
                         End Function)
            Return objRows
        End Function

        ' Puts the rows into the dataset table StrTable (made anew, columns arrResultCols) and a
        ' last row of their debit and credit totals.
        Protected Sub FnPutResult(ByVal StrTable As String, ByVal objRows As List(Of OMRow))
            If DsFlds.Tables.Contains(StrTable) Then DsFlds.Tables.Remove(StrTable)
            Dim dt As DataTable = DsFlds.Tables.Add(StrTable)
            For Each StrCol As String In arrResultCols
                dt.Columns.Add(StrCol, GetType(String))
            Next
            Dim dblDr As Double = 0, dblCr As Double = 0
            For Each objRow As OMRow In objRows
                Dim drNew As DataRow = dt.NewRow()
                For Each StrCol As String In arrResultCols
                    drNew(StrCol) = objRow.FnText(StrCol)
                Next
                drNew("DrAmt") = objRow.FnNum("DrAmt").ToString("0.00", CultureInfo.InvariantCulture)
                drNew("CrAmt") = objRow.FnNum("CrAmt").ToString("0.00", CultureInfo.InvariantCulture)
                dblDr += objRow.FnNum("DrAmt")
                dblCr += objRow.FnNum("CrAmt")
                dt.Rows.Add(drNew)
            Next
            Dim drTot As DataRow = dt.NewRow()
            drTot("Narration") = "Total"
            drTot("DrAmt") = dblDr.ToString("0.00", CultureInfo.InvariantCulture)
            drTot("CrAmt") = dblCr.ToString("0.00", CultureInfo.InvariantCulture)
            dt.Rows.Add(drTot)
        End Sub

        ' The name of a GL head, branch, product or account ("" when there is none).
        Protected Function FnName(ByVal StrSql As String, ByVal StrId As String) As String
            If StrId = "" Then Return ""
            Return FnStr(objDb.FnExecScalar(StrSql, StrId))
        End Function

        Protected Function FnHeadName(ByVal StrHeadId As String) As String
            Return FnName("SELECT HeadName FROM FAS_tGLHead WHERE GLHeadId = @p0", StrHeadId)
        End Function

        Protected Function FnHeadExists(ByVal StrHeadId As String) As Boolean
            Return Not objDb.FnExecScalar("SELECT 1 FROM FAS_tGLHead WHERE GLHeadId = @p0", StrHeadId) Is Nothing
        End Function

        Protected Function FnBrName(ByVal StrBrId As String) As String
            Return FnName("SELECT BrName FROM SAM_tBranch WHERE BrId = @p0", StrBrId)
        End Function

    End Class

End Namespace
