''' <summary>The bank payment voucher UL_MiscTrans_Add_BPVRO, driven through the site as a user does.</summary>
Public Class MiscTransAddBPVROTests
    ''' <summary>
    ''' Opens a fresh entry from the menu, saves it with "C" and returns the message; the refusal
    ''' test calls it twice on one Site.
    ''' </summary>
    Private Shared Function Save(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Bank Payment Voucher RO")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAVoucherWithChequeAndNoteFetchesItBackAndApprovesIt()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher RO")
        ' The lblfilename value is only a name here; no file is written, unlike in the bulk test.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOTxnType", "D"}, {"TXTGlHeadID", "GL300"}, {"TTNDrAmt", "45"}, {"TXTCHQNo", "000777"}, {"TXTInFavour", "Acme Ltd"}, {"lblfilename", "memo.pdf"}})
        ' Opening with "U" loads the saved voucher as awaiting approval, so the "A" below acts on
        ' it.
        site.OpenRecord("TXTFASTxnID", no, "U")
        Assert.Equal("", site.Message())
        Assert.Equal("GL300", site.Field("TXTGlHeadID"))
        Assert.Equal("000777", site.Field("TXTCHQNo"))
        Assert.Equal("Acme Ltd", site.Field("TXTInFavour"))
        Assert.Equal("memo.pdf", site.Field("lblfilename"))
        ' With an office note the approval first gives the note its branch_date_number name.
        site.Toolbar("A")
        Assert.Equal("Record " & no & " authorised.", site.Message())
        ' The expected name is "001_", then the business date from LBLBusnDt with "/" turned into
        ' "-", then "_", the number and ".pdf"; a date shown as dd/mm/yyyy on voucher 42 gives
        ' 001_dd-mm-yyyy_42.pdf.
        Dim renamed = "001_" & site.Field("LBLBusnDt").Replace("/", "-") & "_" & no & ".pdf"
        Assert.Equal(renamed, site.Field("lblfilename"))
        ' The approved voucher keeps the note's new name.
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal(renamed, site.Field("lblfilename"))
    End Sub

    <Fact>
    Public Sub RefusesALineWithoutHeadOrAccountAndApprovingTwice()
        Dim site As New Site
        Assert.Equal("Enter the GL Head ID or the Account ID of line 1.", Save(site, New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TTNDrAmt", "5"}}))
        ' Clears the page between the refused save and the next one; Save reopens the menu itself
        ' anyway.
        site.Toolbar("Z")
        Dim no = Text.RegularExpressions.Regex.Match(Save(site, New Dictionary(Of String, String) From {{"CBOTxnType", "D"}, {"TXTGlHeadID", "GL1"}, {"TTNDrAmt", "5"}}), "Record (\d+) saved").Groups(1).Value
        site.OpenRecord("TXTFASTxnID", no, "U")
        site.Toolbar("A")
        ' A second "U" open of the approved voucher fails with the unauthorised-record message, so
        ' the same voucher cannot be approved twice.
        site.OpenRecord("TXTFASTxnID", no, "U")
        Assert.Equal("No unauthorised record found for " & no & ".", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsAMessageThatHoldsAnApostrophe()
        Dim site As New Site
        site.OpenFromMenu("Bank Payment Voucher RO")
        ' The apostrophe in the number comes back unchanged in the message.
        site.OpenRecord("TXTFASTxnID", "O'Neil")
        Assert.Equal("No record found for O'Neil.", site.Message())
    End Sub
End Class
