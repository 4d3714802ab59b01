''' <summary>The GL head code view screen (UL_GLHeadCode_View): opened from the add screen's View action and from its own menu.</summary>
Public Class GLHeadCodeViewTests
    <Fact>
    Public Sub ShowsTheHeadTheAddScreenSavedFromItsViewActionAndFromItsMenu()
        Dim site As New Site
        ' V, the time and a random number keep the id new on each run.
        Dim id = "V" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
        site.OpenFromMenu("GL Head Code")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {
            {"TXTGLHeadId", id}, {"TXTHeadName", "Bank Charges"}, {"CBOHeadType", "D"}, {"CBOHeadCatg", "E"}, {"TXTTopLvlHeadId", "GL000"}, {"TXTCatgId", "PL"}})
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        ' V on the add screen moves to the view page, which shows the name and the names of the
        ' linked top head and category.
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", id}})
        Assert.Contains("/UL_GLHeadCode_View.aspx", site.Url)
        Assert.Equal("Bank Charges", site.Field("VLBHeadName"))
        Assert.Equal("Cash and Bank", site.Field("DVLBTopLvlHeadId"))
        Assert.Equal("Profit and Loss", site.Field("TXTCatgName"))

        ' Opened from its own menu, the view finds the same head by its id alone.
        site.OpenFromMenu("GL Head Code View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", id}})
        Assert.Equal("", site.Message())
        Assert.Equal(id, site.Field("TXTGLHeadId"))
        Assert.Equal("E", site.Field("VLBHeadCatg"))
        ' Opened afresh from the menu, the view reports an unknown id as not found.
        site.OpenFromMenu("GL Head Code View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", "NOSUCH"}})
        Assert.Equal("No record found for NOSUCH.", site.Message())
    End Sub

    <Fact>
    Public Sub ConfirmsADraftKeepingItsBalanceSheetCategory()
        Dim site As New Site
        Dim id = "W" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
        site.OpenFromMenu("GL Head Code")
        site.Toolbar("N")
        ' F stores the head as a draft without the C save; G on the view screen loads it by id,
        ' and C then saves it with the usual awaiting-authorisation message.
        site.Toolbar("F", New Dictionary(Of String, String) From {
            {"TXTGLHeadId", id}, {"TXTHeadName", "Loans"}, {"CBOHeadType", "C"}, {"CBOHeadCatg", "L"}, {"TXTCatgId", "PL"}, {"TXTBALCATGID", "BSL"}})
        site.OpenFromMenu("GL Head Code View")
        site.Toolbar("G", New Dictionary(Of String, String) From {{"TXTGLHeadId", id}})
        site.Toolbar("C")
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        site.OpenFromMenu("GL Head Code")
        ' After that save, both the category and the balance sheet category given in the draft are
        ' still there.
        site.OpenRecord("TXTGLHeadId", id)
        Assert.Equal("Profit and Loss", site.Field("TXTCatgName"))
        Assert.Equal("Balance Sheet - Liabilities", site.Field("TXTBALCatgName"))
    End Sub

    <Fact>
    Public Sub ModifyOnAViewedHeadOpensItInTheAddScreenAndSavesTheChange()
        Dim site As New Site
        Dim id = "M" & DateTime.Now.ToString("HHmmssfff") & New Random().Next(100, 999)
        site.OpenFromMenu("GL Head Code")
        site.Toolbar("N")
        site.Toolbar("C", New Dictionary(Of String, String) From {
            {"TXTGLHeadId", id}, {"TXTHeadName", "Bank Charges"}, {"CBOHeadType", "D"}, {"CBOHeadCatg", "E"}, {"TXTTopLvlHeadId", "GL000"}, {"TXTCatgId", "PL"}})
        site.OpenFromMenu("GL Head Code View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", id}})
        ' M on a viewed head moves to the add screen with ToolTxt M and the head's fields filled.
        site.Toolbar("M")
        Assert.Contains("/UL_GLHeadCode_Add.aspx", site.Url)
        Assert.Equal("M", site.Field("ToolTxt"))
        Assert.Equal(id, site.Field("TXTGLHeadId"))
        Assert.Equal("Bank Charges", site.Field("TXTHeadName"))
        ' Only the new name is sent with C; the save succeeds and the view afterwards shows Bank
        ' Fees.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTHeadName", "Bank Fees"}})
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        site.OpenFromMenu("GL Head Code View")
        site.Toolbar("V", New Dictionary(Of String, String) From {{"TXTGLHeadId", id}})
        Assert.Equal("Bank Fees", site.Field("VLBHeadName"))
    End Sub
End Class
