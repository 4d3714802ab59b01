Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_FASGLEnquiryFT
    '   DESCRIPTION : OM of the GL enquiry screen (UL_GLEnquiryFT_Add). Its View lists the
    '                 postings of GL heads GLHeadID to GLHeadTo (GLHeadTo empty: GLHeadID only) of
    '                 branch BrID (empty: all branches) into the table GLENQUIRY, with their totals.
    '                 TBLCONTROL.CboDate (list GLRep) chooses the dates: A as on BusnsDt (every
    '                 posting up to that date), P the period FromDate to ToDate. The heads must
    '                 exist, in order; the branch must exist; the dates must be dates, in order.
    '                 DGLHeadID, DGLHeadTo and DBrID show the names.
    '---------------------------------------------------------------------------
    Public Class OM_FASGLEnquiryFT
        Inherits OM_PostingEnquiry

        Private Const FldTable As String = "FAS_tGL"
        Public Const ResultTable As String = "GLENQUIRY"

        Public Sub New()
            MyBase.New()
            FnDefault(FldTable, "BrID", "evBrId")
            FnDefault(FldTable, "DBrID", "evBrName")
            FnDefault(FldTable, "BusnsDt", "evBusnsDt")
            FnServeList("GLRep")
        End Sub

        ' The page opens as on the business date.
        Protected Overrides Function FnPageInit() As String
            MyBase.FnPageInit()
            If DsFlds.Tables.Contains("TBLCONTROL") AndAlso FnDsRow("TBLCONTROL").FnText("CboDate") = "" Then FnSetCell(FnDsRow0("TBLCONTROL"), "CboDate", "A")
            Return "-1"
        End Function

        ' The date choice: as on the business date, or a period that ends on it.
        Protected Overrides Function FnUIEvent(ByVal CtlName As String, ByVal EventName As String) As String
            If CtlName <> "CBOCboDate" OrElse Not DsFlds.Tables.Contains(FldTable) Then Return "-1"
            Dim drFld As DataRow = FnDsRow0(FldTable)
            If FnDsRow("TBLCONTROL").FnText("CboDate") = "P" Then
                FnSetCell(drFld, "BusnsDt", "")
                If FnStr(drFld("ToDate")) = "" Then FnSetCell(drFld, "ToDate", FnEntVar("evBusnsDt"))
            Else
                FnSetCell(drFld, "FromDate", "")
                FnSetCell(drFld, "ToDate", "")
                If FnStr(drFld("BusnsDt")) = "" Then FnSetCell(drFld, "BusnsDt", FnEntVar("evBusnsDt"))
            End If
            Return "-1"
        End Function

        Protected Overrides Function FnEnquire() As String
            Dim objFld As OMRow = FnDsRow(FldTable)
            Dim StrFrom As String = objFld.FnText("GLHeadID")
            Dim StrTo As String = objFld.FnText("GLHeadTo")
            If StrFrom = "" Then Return FnMsg("OM001", "VALIDATIONS", FnCaption("GLHeadID"))
            If StrTo = "" Then StrTo = StrFrom
            For Each StrHead As String In New String() {StrFrom, StrTo}
                If Not FnHeadExists(StrHead) Then Return FnMsg("OM002", "VALIDATIONS", StrHead)
            Next
            If String.CompareOrdinal(StrFrom, StrTo) > 0 Then Return FnMsg("OMGLE01", "VALIDATIONS", StrFrom, StrTo)
            Dim StrBr As String = objFld.FnText("BrID")
            If StrBr <> "" AndAlso FnBrName(StrBr) = "" Then Return FnMsg("OMGLE02", "VALIDATIONS", StrBr)

            Dim dtFrom As Date? = Nothing, dtTo As Date? = Nothing
            Dim dtVal As Date
            If FnDsRow("TBLCONTROL").FnText("CboDate") = "P" Then
                For Each StrCol As String In New String() {"FromDate", "ToDate"}
                    If Not FnDate(objFld.FnText(StrCol), dtVal) Then Return FnMsg("OMGLE03", "VALIDATIONS", FnCaption(StrCol), Global_asax.DateFormat)
                    If StrCol = "FromDate" Then dtFrom = dtVal Else dtTo = dtVal
                Next
                If dtFrom.Value > dtTo.Value Then Return FnMsg("OMGLE04", "VALIDATIONS", objFld.FnText("FromDate"), objFld.FnText("ToDate"))
            Else
                If Not FnDate(objFld.FnText("BusnsDt"), dtVal) Then Return FnMsg("OMGLE03", "VALIDATIONS", FnCaption("BusnsDt"), Global_asax.DateFormat)
                dtTo = dtVal
            End If

            Dim drFld As DataRow = FnDsRow0(FldTable)
            FnSetCell(drFld, "DGLHeadID", FnHeadName(StrFrom))
            FnSetCell(drFld, "DGLHeadTo", FnHeadName(StrTo))
            FnSetCell(drFld, "DBrID", FnBrName(StrBr))
            FnPutResult(ResultTable, FnPostings(StrFrom, StrTo, "", StrBr, "", dtFrom, dtTo))
            Return "-1"
        End Function

    End Class

End Namespace
