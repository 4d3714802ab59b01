Imports System.Text.RegularExpressions

''' <summary>The task schedule dialog (TskSchldr1): its lists and options as its first load fills them.</summary>
Public Class TskSchldr1Tests
    ''' <summary>
    ''' Returns the text of each option in the named select, in page order. The select is cut out
    ''' first so options from other lists are not counted, and a missing select gives an empty
    ''' array.
    ''' </summary>
    Private Shared Function Options(html As String, name As String) As String()
        Dim sel = Regex.Match(html, "<select name=""" & name & """.*?</select>", RegexOptions.Singleline).Value
        Return Regex.Matches(sel, "<option[^>]*>([^<]*)</option>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub FillsTheListsAndOptionsOnceAndRegistersFnOnLoad()
        Dim site As New Site
        site.OpenFromMenu("Task Scheduler")
        Assert.Equal({"Monthly", "Weekly", "Daily"}, Options(site.Html, "CBOExecWhen"))
        ' The month list runs 1 to 12, and the day list runs 1 to 31 followed by Last.
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(i) CStr(i)).ToArray(), Options(site.Html, "CBOExevMT"))
        Assert.Equal(Enumerable.Range(1, 31).Select(Function(i) CStr(i)).Concat({"Last"}).ToArray(), Options(site.Html, "CBODtMT"))
        ' On first load the first option button is checked, and of the three monthly lists only
        ' the day-of-month list is enabled.
        Assert.Matches("<input[^>]*id=""Opt1""[^>]*checked", site.Html)
        Assert.Matches("<select name=""CBOCntMT""[^>]*disabled", site.Html)
        Assert.Matches("<select name=""CBODysMT""[^>]*disabled", site.Html)
        Assert.DoesNotMatch("<select name=""CBODtMT""[^>]*disabled", site.Html)
        Assert.Contains("FnOnLoad();closing=true;", site.Html)
        ' A postback keeps the lists as they were and does not run FnOnLoad again.
        site.PostBack("")
        Assert.Equal({"Monthly", "Weekly", "Daily"}, Options(site.Html, "CBOExecWhen"))
        Assert.DoesNotContain("FnOnLoad();closing=true;", site.Html)
    End Sub
End Class
