Imports System.Net

''' <summary>The business operation entry (UL_BOEntry_Add), driven through the site as a user does.</summary>
Public Class BOEntryAddTests
    ''' <summary>
    ''' Opens the screen from its menu, sends toolbar action N, submits the given values with C and
    ''' returns the screen's message; used by the cases that expect a refusal.
    ''' </summary>
    Private Shared Function NewEntry(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Business Operation Entry")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAnEntryWithItsGridAndFetchesItBackByTransactionId()
        Dim site As New Site
        site.OpenFromMenu("Business Operation Entry")
        ' AddRecord returns the key the save produced; the narration holds markup characters and
        ' the grid is raw ROWS XML, so both must survive the round trip unescaped.
        Dim id = site.AddRecord(New Dictionary(Of String, String) From {
            {"CBOHeadType", "D"}, {"TXTOppAcctId", "ACC9"}, {"TTNDDAmount", "5000"}, {"TTNCommAmount", "25"}, {"TXTFavouring", "R. Kumar"},
            {"TXTInstrNo", "DD001"}, {"MULNarration", "Draft <issued> & sent"},
            {"GRDTransactions", "<ROWS><ROW ID=""1""><HeadType>C</HeadType><OppBrId>001</OppBrId><DDAmount>100</DDAmount></ROW></ROWS>"}})
        site.OpenRecord("TTNInsGrpID", id)
        Assert.Equal("", site.Message())
        Assert.Equal("D", site.Field("CBOHeadType"))
        Assert.Equal("ACC9", site.Field("TXTOppAcctId"))
        Assert.Equal("R. Kumar", site.Field("TXTFavouring"))
        ' The amount comes back formatted, so it is parsed with the invariant culture and compared
        ' as a number, 5000, rather than as text.
        Assert.Equal(5000.0, Double.Parse(site.Field("TTNDDAmount"), Globalization.CultureInfo.InvariantCulture))
        Assert.Equal("Draft <issued> & sent", site.Field("MULNarration"))
        ' The grid amount entered as 100 is returned with two decimals, 100.00.
        Assert.Contains("<DDAmount>100.00</DDAmount>", site.Field("GRDTransactions"))
    End Sub

    <Fact>
    Public Sub RefusesAMissingHeadTypeANonPositiveAmountAndAnUnknownId()
        Dim site As New Site
        Assert.Equal("Select the Head Type.", NewEntry(site, New Dictionary(Of String, String) From {{"TXTOppAcctId", "ACC9"}, {"TTNDDAmount", "10"}}))
        ' The second case follows Z and N, the same sequence that starts an entry, and gives a
        ' head type but a zero amount so only the amount rule can fail.
        site.Toolbar("Z")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {{"CBOHeadType", "C"}, {"TTNDDAmount", "0"}})
        Assert.Equal("The Txn Amount must be greater than zero.", site.Message())
        ' An id that was never saved gives the not-found message naming that id.
        site.OpenRecord("TTNInsGrpID", "999999")
        Assert.Equal("No record found for 999999.", site.Message())
    End Sub
End Class
