' Sets the captions of this page's field labels and its title from one menu ID. The menu ID comes
' from the hidden query-string field, and every caption lookup uses that ID as a key prefix. Each
' label gets its text from FnAsgnCaptn, which receives the caption XML document, a default English
' caption, a field key, and the resource text stored under "<menuId>_<fieldKey>" in the current
' language strlang. The page title alone has no default caption and falls back to the product name
' from ObjDAL when its result is empty.
Imports TTUtils
Imports System.Math
Imports System.DateTime
Imports System.Data.SqlClient
Imports System.Web
Imports OM_FAS
Imports TTWebCntrls

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The same xmlDoc is passed to every FnAsgnCaptn call. HdnPageQryStrVal must already hold the
    ''' query-string value, because the menu ID is read from it first.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim LStrMnuId As String
            Dim LSTRRefSNo As String
            Dim LStrCaption As String

            ' LStrMnuId prefixes every resource key below. If it is wrong, every label gets
            ' resource text from another menu, or none at all.
            LStrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' The default caption here is empty instead of English text, so an empty result
            ' signals that neither the XML nor the resources gave the page a caption.
            LStrCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(LStrMnuId & "_" & "PGCaption", strlang, "CAPTION"))

            ' An empty caption falls back to the product name looked up by menu ID. The title is
            ' then never left blank only because no caption is configured.
            If LStrCaption = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(LStrMnuId)
            Else
                LTXTPGCaption.Text = LStrCaption
            End If

            ' Each label follows one pattern. For example, with menu ID M the business-date label
            ' passes default "Business Date", key "BusnDt" and the resource read under "M_BusnDt".
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(LStrMnuId & "_" & "BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(LStrMnuId & "_" & "FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(LStrMnuId & "_" & "BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(LStrMnuId & "_" & "PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(LStrMnuId & "_" & "AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(LStrMnuId & "_" & "GlHeadID", strlang, "CAPTION"))
            ' The keys suffixed with 1 (BrID1, PrdID1, GlHeadID1, AcctID1) are separate from their
            ' unsuffixed twins. Each label of the second group can therefore be captioned on its
            ' own while sharing the same defaults.
            LTXTBrID1.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID1", objTdll.FNReadResource(LStrMnuId & "_" & "BrID1", strlang, "CAPTION"))
            LTXTStCode.Text = FnAsgnCaptn(xmlDoc, "State Code", "StCode", objTdll.FNReadResource(LStrMnuId & "_" & "StCode", strlang, "CAPTION"))
            LTXTPrdID1.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID1", objTdll.FNReadResource(LStrMnuId & "_" & "PrdID1", strlang, "CAPTION"))
            LTXTGLHeadID1.Text = FnAsgnCaptn(xmlDoc, "Gl Head ID", "GlHeadID1", objTdll.FNReadResource(LStrMnuId & "_" & "GlHeadID1", strlang, "CAPTION"))
            LTXTAcctID1.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID1", objTdll.FNReadResource(LStrMnuId & "_" & "AcctID1", strlang, "CAPTION"))
            LTXTSTApp.Text = FnAsgnCaptn(xmlDoc, "GST Applicable", "STApp", objTdll.FNReadResource(LStrMnuId & "_" & "STApp", strlang, "CAPTION"))
            LTXTSTRegNo.Text = FnAsgnCaptn(xmlDoc, "GST RegNo", "STRegNo", objTdll.FNReadResource(LStrMnuId & "_" & "STRegNo", strlang, "CAPTION"))
            LTXTSTPercent.Text = FnAsgnCaptn(xmlDoc, "GST Percentage", "STPercent", objTdll.FNReadResource(LStrMnuId & "_" & "STPercent", strlang, "CAPTION"))
            LTXTSTAmt.Text = FnAsgnCaptn(xmlDoc, "GST Amount", "STAmt", objTdll.FNReadResource(LStrMnuId & "_" & "STAmt", strlang, "CAPTION"))
            LTXTSTEligiblePercentage.Text = FnAsgnCaptn(xmlDoc, "ST Eligible Percentage", "STEligiblePercentage", objTdll.FNReadResource(LStrMnuId & "_" & "STEligiblePercentage", strlang, "CAPTION"))
            LTXTSTGrossAmt.Text = FnAsgnCaptn(xmlDoc, "ST Gross Amount", "STGrossAmt", objTdll.FNReadResource(LStrMnuId & "_" & "STGrossAmt", strlang, "CAPTION"))
            LTXTTDSApp.Text = FnAsgnCaptn(xmlDoc, "TDS Applicable", "TDSApp", objTdll.FNReadResource(LStrMnuId & "_" & "TDSApp", strlang, "CAPTION"))
            LTXTTDSPanNo.Text = FnAsgnCaptn(xmlDoc, "TDS PAN No", "TDSPanNo", objTdll.FNReadResource(LStrMnuId & "_" & "TDSPanNo", strlang, "CAPTION"))
            LTXTTDSPercent.Text = FnAsgnCaptn(xmlDoc, "TDS Percentage", "TDSPercent", objTdll.FNReadResource(LStrMnuId & "_" & "TDSPercent", strlang, "CAPTION"))
            LTXTTDSAmt.Text = FnAsgnCaptn(xmlDoc, "TDS Amount", "TDSAmt", objTdll.FNReadResource(LStrMnuId & "_" & "TDSAmt", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(LStrMnuId & "_" & "TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(LStrMnuId & "_" & "TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(LStrMnuId & "_" & "Narration", strlang, "CAPTION"))
            ' LMULNarration1 reuses the "Narration" key and default of the label above. Both
            ' narration labels always show the same caption.
            LMULNarration1.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(LStrMnuId & "_" & "Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(LStrMnuId & "_" & "DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(LStrMnuId & "_" & "CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(LStrMnuId & "_" & "ValueDt", strlang, "CAPTION"))


        Catch ex As Exception
            ' A bare Throw re-raises the exception with its original stack trace. The caller must
            ' handle any failure, and labels set before the failure keep their new text.
            Throw
        End Try

    End Sub
End Class
End Namespace
