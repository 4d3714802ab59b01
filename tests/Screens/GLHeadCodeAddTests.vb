Imports System.Text.RegularExpressions

''' <summary>The GL head code screen (UL_GLHeadCode_Add), driven through the site as a user does.</summary>
Public Class GLHeadCodeAddTests
    ''' <summary>
    ''' T, the time to the millisecond and a random number from 100 to 998 (Next excludes its upper
    ''' bound 999) make an id that rarely repeats across runs.
    ''' </summary>
    Private Shared Function NewHeadId() As String
        Return "T" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
    End Function

    ''' <summary>
    ''' Opens the screen, sends N then C with the values, and returns the message.
    ''' </summary>
    Private Shared Function NewHead(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("GL Head Code")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesAHeadAndFetchesItBackWithItsNames()
        Dim site As New Site
        Dim id = NewHeadId()
        ' The page returned by OpenFromMenu lists existing heads as "id - name".
        Assert.Contains("GL100 - Cash in Hand", site.OpenFromMenu("GL Head Code"))
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", NewHead(site, New Dictionary(Of String, String) From {
            {"TXTGLHeadId", id}, {"TXTHeadName", "Rent Paid"}, {"CBOHeadType", "D"}, {"CBOHeadCatg", "E"},
            {"TXTTopLvlHeadId", "GL000"}, {"TXTCatgId", "PL"}, {"TXTBALCATGID", "BSL"}, {"CHKPostedHead", "on"}}))
        ' Fetching by id fills the names of the linked codes: GL000 is Cash and Bank, PL is Profit
        ' and Loss, BSL is Balance Sheet - Liabilities.
        site.OpenRecord("TXTGLHeadId", id)
        Assert.Equal("", site.Message())
        Assert.Equal("Rent Paid", site.Field("TXTHeadName"))
        Assert.Equal("E", site.Field("CBOHeadCatg"))
        Assert.Equal("Cash and Bank", site.Field("DTXTTopLvlHeadId"))
        Assert.Equal("Profit and Loss", site.Field("TXTCatgName"))
        Assert.Equal("Balance Sheet - Liabilities", site.Field("TXTBALCatgName"))
        ' CBOCyId was never posted, yet INR comes back.
        Assert.Equal("INR", site.Field("CBOCyId"))
        ' A ticked check box comes back as a non-null field and an unticked one as null.
        Assert.NotNull(site.Field("CHKPostedHead"))
        Assert.Null(site.Field("CHKDirectPosting"))
    End Sub

    <Fact>
    Public Sub RefusesMissingNameUnknownTopHeadNoCurrencyAndAnExistingOrUnknownId()
        Dim site As New Site
        Dim id = NewHeadId()
        Dim head As New Dictionary(Of String, String) From {{"TXTGLHeadId", id}, {"CBOHeadType", "C"}, {"CBOHeadCatg", "L"}}
        ' The first submit lacks TXTHeadName; each later step adds or changes one field, so each
        ' message isolates one rule.
        Assert.Equal("Head Name is required.", NewHead(site, head))
        head("TXTHeadName") = "Deposits"
        head("TXTTopLvlHeadId") = "GL999"
        site.Toolbar("C", head)
        Assert.Equal("Top Level Head GL999 does not exist.", site.Message())
        ' With Multi Currency unticked, an empty currency is refused; ticking CHKMultiCyId then
        ' lets the same head save.
        head("TXTTopLvlHeadId") = ""
        head("CBOCyId") = ""
        site.Toolbar("C", head)
        Assert.Equal("Select the Currency Id, or tick Multi Currency.", site.Message())
        head("CHKMultiCyId") = "on"
        site.Toolbar("C", head)
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        site.Toolbar("Z")
        site.Toolbar("N")
        ' GL100 is a seeded head, so creating it again is refused.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTGLHeadId", "GL100"}, {"TXTHeadName", "Again"}, {"CBOHeadType", "D"}, {"CBOHeadCatg", "A"}})
        Assert.Equal("Record GL100 already exists.", site.Message())
        site.OpenRecord("TXTGLHeadId", "NOSUCH")
        Assert.Equal("No record found for NOSUCH.", site.Message())
    End Sub

    <Fact>
    Public Sub ShowsTheMessageForAnIdWithAnAmpersand()
        Dim site As New Site
        site.OpenFromMenu("GL Head Code")
        site.OpenRecord("TXTGLHeadId", "R&D")
        Assert.Equal("No record found for R&D.", site.Message())
    End Sub
End Class
