''' <summary>The task entity screen (UL_TaskEntity_Add), driven through the site as a user does.</summary>
Public Class TaskEntityAddTests
    ''' <summary>
    ''' Opens the screen from the menu, which signs in as admin each time, then starts a new record
    ''' with N and saves the values with C. It returns whatever message the page then shows, so
    ''' callers can assert on a save or on a refusal.
    ''' </summary>
    Private Shared Function NewTask(site As Site, values As Dictionary(Of String, String)) As String
        site.OpenFromMenu("Task Entity")
        site.Toolbar("N")
        site.Toolbar("C", values)
        Return site.Message()
    End Function

    <Fact>
    Public Sub SavesATaskWithItsParametersAndFetchesItBack()
        Dim site As New Site
        ' The clock's ticks make the task id unique for each run, so a record saved by an earlier
        ' run never clashes with this one.
        Dim id = "TE" & DateTime.Now.Ticks.ToString()
        ' The parameter grid is posted the way the grid itself posts it: an XML block of ROW
        ' elements with PrmId left empty for new rows, and the row count in GRDParamDet_RecCnt.
        Dim grid = "<ROWS><ROW><PrmName>BrId</PrmName><PrmType>STRING</PrmType><OptionalPrm>N</OptionalPrm><OutputPrm>N</OutputPrm><PrmId></PrmId></ROW>" &
                   "<ROW><PrmName>Amount</PrmName><PrmType>DECIMAL</PrmType><OptionalPrm>Y</OptionalPrm><OutputPrm>Y</OutputPrm><PrmId></PrmId></ROW></ROWS>"
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", NewTask(site, New Dictionary(Of String, String) From {
            {"TXTTaskId", id}, {"TXTTaskName", "Post interest"}, {"CBOTaskType", "SP"}, {"CBOBasedOn", "BR"}, {"TXTQryTxt", "usp_PostInterest"},
            {"GRDParamDet", grid}, {"GRDParamDet_RecCnt", "2"}}))
        site.OpenRecord("TXTTaskId", id)
        Assert.Equal("", site.Message())
        Assert.Equal("Post interest", site.Field("TXTTaskName"))
        Assert.Equal("SP", site.Field("CBOTaskType"))
        Assert.Equal("usp_PostInterest", site.Field("TXTQryTxt"))
        ' When the task is read back, the second parameter has been given PrmId 2 and its fields
        ' come out in this order.
        Assert.Contains("<PrmId>2</PrmId><PrmName>Amount</PrmName><PrmType>DECIMAL</PrmType><OptionalPrm>Y</OptionalPrm>", site.Field("GRDParamDet"))
    End Sub

    <Fact>
    Public Sub GivesAParameterAddedAfterADeleteAnIdNoOtherParameterHas()
        Dim site As New Site
        Dim id = "TI" & DateTime.Now.Ticks.ToString()
        NewTask(site, New Dictionary(Of String, String) From {{"TXTTaskId", id}, {"TXTTaskName", "Close day"}, {"CBOTaskType", "SP"}, {"TXTQryTxt", "usp_Close"},
            {"GRDParamDet", "<ROWS><ROW><PrmName>BrId</PrmName><PrmType>STRING</PrmType></ROW><ROW><PrmName>Rate</PrmName><PrmType>DECIMAL</PrmType></ROW></ROWS>"}})
        ' OpenRecord clears the screen with Z and then asks for the task with M, which loads the
        ' saved parameters for the change that follows.
        site.OpenRecord("TXTTaskId", id)
        ' Parameter 1 deleted and one added on the page, as the grid posts them.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"GRDParamDet_DelRows", "1"},
            {"GRDParamDet", "<ROWS><ROW ID=""2""><PrmId>2</PrmId><PrmName>Rate</PrmName><PrmType>DECIMAL</PrmType></ROW><ROW><PrmName>Days</PrmName><PrmType>INTEGER</PrmType><PrmId></PrmId></ROW></ROWS>"}})
        Assert.Equal("Record " & id & " saved; it awaits authorisation.", site.Message())
        site.OpenRecord("TXTTaskId", id)
        ' Parameter 2 keeps its id, and the row added after parameter 1 was deleted gets 3, not
        ' the freed 1.
        Assert.Contains("<PrmId>2</PrmId><PrmName>Rate</PrmName>", site.Field("GRDParamDet"))
        Assert.Contains("<PrmId>3</PrmId><PrmName>Days</PrmName>", site.Field("GRDParamDet"))
    End Sub

    <Fact>
    Public Sub RefusesMissingFieldsOfTheTaskAndItsTypeAndAnUnknownId()
        Dim site As New Site
        ' Each refusal below is checked in turn on the same open screen; this first one leaves out
        ' the task name.
        Assert.Equal("Task Name is required.", NewTask(site, New Dictionary(Of String, String) From {{"TXTTaskId", "TX1"}, {"CBOTaskType", "SP"}, {"TXTQryTxt", "usp_X"}}))
        ' Type CM asks for a class name that SP did not, so posting only a component name is
        ' refused.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTTaskId", "TX1"}, {"TXTTaskName", "n"}, {"CBOTaskType", "CM"}, {"TXTCompName", "Comp"}})
        Assert.Equal("Enter the Class Name: task type CM needs it.", site.Message())
        ' A parameter name with no type is refused, and the message counts parameters from 1.
        site.Toolbar("C", New Dictionary(Of String, String) From {{"TXTTaskId", "TX1"}, {"TXTTaskName", "n"}, {"CBOTaskType", "SP"}, {"TXTQryTxt", "usp_X"}, {"TXTPrmName", "p1"}})
        Assert.Equal("Enter the Parameter Type of parameter 1.", site.Message())
        ' An id that no record has gives the not-found message rather than an empty form.
        site.OpenRecord("TXTTaskId", "NOSUCHTASK")
        Assert.Equal("No record found for NOSUCHTASK.", site.Message())
    End Sub

    <Fact>
    Public Sub ChoosingATaskTypeDisablesTheOtherTypesFields()
        Dim site As New Site
        site.OpenFromMenu("Task Entity")
        site.Toolbar("N")
        ' The task type change posts back through the combo itself, as its client change does, not
        ' through the toolbar.
        site.PostBack("CBOTaskType", New Dictionary(Of String, String) From {{"CBOTaskType", "CM"}})
        ' The page answers with FnTaskGroupsProp calls, one per field, and their arguments differ
        ' between the SP query field and the CM class field.
        Assert.Contains("FnTaskGroupsProp('TXTQryTxt','false','','','','true')", site.Html)
        Assert.Contains("FnTaskGroupsProp('TXTCompClass','true','','','','false')", site.Html)
    End Sub
End Class
