' Backs the page that adds a link between a task and a branch, keeping the form's values in the
' shared dataset dsFlds and deciding which controls can be edited. Each server round trip runs in
' one order: FnAssignToDataset copies the controls into dsFlds (page init skips this), the
' evDateTime column is stamped, dsFlds is sent as XML to an objOMan call, and the XML that comes
' back is read into dsFlds again. FnExecuteTask then turns the evTaskName column into client
' script and server task calls. FnClearDataset resets the dataset to blank defaults, and
' FnShowNonKeyFlds switches the form between key entry and detail entry.
#Region "Imports"

Imports System.Web.UI.HtmlControls
Imports WELNONO.FAS.OM
Imports System.Web
Imports System.Web.UI
#End Region

Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add : Inherits System.Web.UI.Page
#Region " Web Form Designer Generated Code "

#End Region

#Region " Web Form Enable Controls Function"

    ''' <summary>
    ''' Sets the key fields, branch id and execute time, to the given state; FnShowNonKeyFlds passes
    ''' the opposite of the detail-field state, so key and detail entry swap.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBrId.Enabled = Enabled
            CBOExecTime.Enabled = Enabled
        Catch
            ' A bare Throw rethrows the caught exception with its original stack trace, so callers
            ' see where the failure really happened.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnShowNonKeyFlds calls this, but its body changes no control.
    ''' </summary>
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Changes the branch-id lookup both ways: it sets Disabled and swaps the CSS class, so the
    ''' lookup looks disabled as well as being disabled.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrId.Disabled = Not Enabled
            ' The old class is removed first, so after the call only "find" or "finddisabled" is
            ' set.
            TTFTXTBrId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrId.Attributes.Add("Class", "find")
            Else
                TTFTXTBrId.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as FnEnableSubKeyCtls, but for the task-id lookup, which is usable only in
    ''' detail mode.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTTaskId.Disabled = Not Enabled
            TTFTXTTaskId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTTaskId.Attributes.Add("Class", "find")
            Else
                TTFTXTTaskId.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies the cell in row 0 of the named table and column into the hidden
    ''' field Hdnxml; when False it does nothing, so this never reads the field back into the
    ''' dataset.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' CStr throws on a DBNull cell, and Rows(0) throws if the table has no rows;
                ' FnClearDataset is what makes sure row 0 exists.
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0).Item(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Web Form DataSet Function"

    ''' <summary>
    ''' Puts the page's dataset back into its blank state: each of the four tables gets a row 0 if
    ''' it has none, and that row is reset, text columns to "" and count columns to 0.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            ' Rows(0) below would throw on an empty table, so a blank row is added first when
            ' needed.
            If (dsFlds.Tables.Item("FAS_tTaskBrLink").Rows.Count <= 0) Then
                Dim drCtl As DataRow
                drCtl = dsFlds.Tables.Item("FAS_tTaskBrLink").NewRow
                dsFlds.Tables.Item("FAS_tTaskBrLink").Rows.Add(drCtl)
            End If

            With dsFlds.Tables.Item("FAS_tTaskBrLink").Rows(0)
                .Item("DBrId") = ""
                .Item("BrId") = ""
                .Item("ExecTime") = ""
                .Item("DTaskId") = ""
                .Item("TaskId") = ""
                .Item("Purpose") = ""
                .Item("StartDt") = ""
                .Item("EndDt") = ""
                ' SeqNo, Predec and Success get 0, not "", so they are treated as numbers.
                .Item("SeqNo") = 0
                .Item("Predec") = 0
                .Item("Success") = 0
            End With

            If (dsFlds.Tables.Item("TBLCONTROL").Rows.Count <= 0) Then
                Dim drCtl As DataRow
                drCtl = dsFlds.Tables.Item("TBLCONTROL").NewRow
                dsFlds.Tables.Item("TBLCONTROL").Rows.Add(drCtl)
            End If

            With dsFlds.Tables.Item("TBLCONTROL").Rows(0)
                .Item("TaskDetails_GrdXml") = ""
                .Item("TaskDetails_TotXml") = ""
                .Item("TaskDetails_DelRows") = ""
                .Item("TaskDetails_GridRecCnt") = 0
                .Item("FreqDet") = ""
                .Item("OprBrID") = ""
            End With

            If (dsFlds.Tables.Item("TBLCONTROLDEF").Rows.Count <= 0) Then
                Dim drdef As DataRow
                drdef = dsFlds.Tables.Item("TBLCONTROLDEF").NewRow
                dsFlds.Tables.Item("TBLCONTROLDEF").Rows.Add(drdef)
            End If

            With dsFlds.Tables.Item("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With

            ' TBLOMTASK only gets its row here; its columns are reset by ProcClearOMTaskDS on the
            ' next line.
            If (dsFlds.Tables.Item("TBLOMTASK").Rows.Count <= 0) Then
                Dim drTask As DataRow
                drTask = dsFlds.Tables.Item("TBLOMTASK").NewRow
                dsFlds.Tables.Item("TBLOMTASK").Rows.Add(drTask)
            End If
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Web Form ShowNonKeyFlds & Set Focus to First Control"

    ''' <summary>
    ''' Switches the form between key mode (ShwNonKeyflds False: key fields on, detail fields off)
    ''' and detail mode (the reverse).
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page the parent form's controls are all turned off in both modes, so only
            ' this page can be edited.
            If IsChildPage Then
                Me.FnEnableParentFrmCtls(False)
                Me.FnEnableParentFrmSubCtls(False)
                Me.FnEnableParentFrmKeyCtls(False)
                Me.FnEnableParentFrmSubKeyCtls(False)
            Else
                Me.FnEnableParentFrmCtls(ShwNonKeyflds)
                Me.FnEnableParentFrmSubCtls(ShwNonKeyflds)
                Me.FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                Me.FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            Me.FnEnableCtls(ShwNonKeyflds)
            Me.FnEnableSubCtls(ShwNonKeyflds)
            Me.FnEnableKeyCtls(Not ShwNonKeyflds)
            Me.FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Focus goes to the first detail control in detail mode and to the branch id in key
            ' mode, unless the caller turns focus off.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    Me.FnFocusToFirstCtl()
                Else
                    Me.FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                ' Focus is set only when the box is enabled.
                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            Else
                If TXTBrId.Enabled = True Then SetFocus("TXTBrId")
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Web Form FrameWork Function"

    ''' <summary>
    ''' Save path: returns element 0 of the objOMan.FnSetToDB result and reads element 1, the
    ''' returned XML, back into dsFlds, so the controls can show what the call returned.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Call FnAssignToDataset()
            ' evDateTime is the date in Global_asax.DateFormat, two spaces, then the time of day,
            ' e.g. "<date>  14:05:09.1234567".
            Call FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            Dim StrRetValue() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrRetValue(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same order as FnExecuteValues, but calls FnCallFrmUIEvent with the control and event names,
    ''' for control events instead of a save.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            Dim StrRetValue() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(StrRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrRetValue(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' There are no user inputs yet at page init, so FnAssignToDataset is not called; only the
    ''' timestamp is set before the dataset is sent.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Call FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            Dim StrRetValue() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRetValue(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits a "|" list of task names. With a function name it returns one JavaScript call per
    ''' name, e.g. "Save|Print" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('Save');FnExecuteTasks('Print');". With an empty name it returns no script
    ''' and passes each name to FnExeCuteServerTasks.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrSplit() As String = Split(Value, "|")
            Dim j As Integer
            For j = 0 To StrSplit.Length - 1
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & StrSplit(j) & "');"
                Else
                    FnExeCuteServerTasks(StrSplit(j))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the tasks named in the evTaskName column after each round trip, once as client script
    ''' and once on the server, then calls AsgnEntColintoStorage; an empty task name skips all of
    ''' this.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The name is also stored in ViewState, so later postbacks can read the last task
            ' list.
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

            If Me.ViewState("ScrTaskName") <> "" Then
                Dim StrClientTask As String
                StrClientTask = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Separate script keys let a default task script and an event task script both be
                ' registered in the same request, since RegisterStartupScript keeps only the first
                ' script for a given key.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrClientTask)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrClientTask)
                End If
                FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                Call AsgnEntColintoStorage()

            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnXMLforCaption Function"

    ''' <summary>
    ''' Returns a fixed XML list that pairs each page control name with its display caption; FreqDet
    ''' has an empty caption, and PGCaption holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Dim strXMLfornvcCaption As String
            strXMLfornvcCaption = "<DETAIL>" & _
            "  <Table>" & _
            "    <PageCtlName>BrId</PageCtlName>" & _
            "    <PageCtlCaption>Branch Id</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>EndDt</PageCtlName>" & _
            "    <PageCtlCaption>End Date</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>ExecTime</PageCtlName>" & _
            "    <PageCtlCaption>Execute Time</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>FreqDet</PageCtlName>" & _
            "    <PageCtlCaption />" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>Frequency</PageCtlName>" & _
            "    <PageCtlCaption>Frequency</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>OprBrID</PageCtlName>" & _
            "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>PGCaption</PageCtlName>" & _
            "    <PageCtlCaption>Task Branch Link</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>Predec</PageCtlName>" & _
            "    <PageCtlCaption>Predecessor</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>Purpose</PageCtlName>" & _
            "    <PageCtlCaption>Purpose</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>SeqNo</PageCtlName>" & _
            "    <PageCtlCaption>Seq.No</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>StartDt</PageCtlName>" & _
            "    <PageCtlCaption>Start Date</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>Success</PageCtlName>" & _
            "    <PageCtlCaption>Successor</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>TaskDetails</PageCtlName>" & _
            "    <PageCtlCaption>TaskDetails</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>TaskId</PageCtlName>" & _
            "    <PageCtlCaption>Task Id</PageCtlCaption>" & _
            "  </Table>" & _
            "</DETAIL>"
            Return strXMLfornvcCaption
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnExecuteTask"

    ''' <summary>
    ''' FnSplitTaskGrp sends each single server task name here; the body does nothing with it and
    ''' returns Nothing.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function

#End Region

End Class
End Namespace
