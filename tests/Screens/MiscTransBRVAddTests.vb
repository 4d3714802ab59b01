''' <summary>The bank receipt voucher (UL_MiscTrans_BRV_Add), driven through the site as a user does.</summary>
Public Class MiscTransBRVAddTests
    <Fact>
    Public Sub SavesAVoucherWithItsInstrumentAndRefusesMistakes()
        Dim site As New Site
        site.OpenFromMenu("Bank Receipt Voucher")
        ' Instrument fields and one credit line go together in a single AddRecord. The instrument
        ' amount and the line amount are both 900.
        Dim no = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOInstrTypCd", "DD"}, {"TTNChequeNo", "44559885"}, {"TXTDrawnBnk", "State Bank"}, {"TTCInstrAmt", "900"}, {"TTDInstrDt", "12/12/2026"},
            {"CBOTxnType", "C"}, {"TXTGlHeadID", "GL300"}, {"TTNCrAmt", "900"}, {"MULNarration", "DD received"}})
        site.OpenRecord("TXTFASTxnID", no)
        Assert.Equal("", site.Message())
        Assert.Equal("DD", site.Field("CBOInstrTypCd"))
        Assert.Equal("44559885", site.Field("TTNChequeNo"))
        Assert.Equal("State Bank", site.Field("TXTDrawnBnk"))
        Assert.Equal("12/12/2026", site.Field("TTDInstrDt"))
        Assert.Equal("GL300", site.Field("TXTGlHeadID"))
        Assert.Equal("DD received", site.Field("MULNarration"))

        ' Z and then N start a fresh entry on the same screen. The entry that follows has no
        ' CBOInstrTypCd, so the instrument type is the field refused.
        site.Toolbar("Z")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOTxnType", "C"}, {"TXTGlHeadID", "GL300"}, {"TTNCrAmt", "10"}})
        Assert.Equal("Select the Instrument Type.", site.Message())
        ' Runs after the refusal without reopening the screen.
        site.OpenRecord("TXTFASTxnID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
