' Loads and saves a task-entity form through the page-level dataset dsFlds. That dataset holds one
' working row per table: task header, parameter-grid state, current parameter, hidden key and OM
' task. FnRetriveFromDs copies those rows into the controls, FnClearDataset blanks them, and
' FnShowNonKeyFlds switches the form between key entry (TaskId editable) and detail entry (the
' other fields editable). Each server round trip serializes ColnEntVar and dsFlds to XML and sends
' it to objOMan. It then parses the reply's second element back into the same dataset and
' collection and returns the first. It then calls FnExecuteTask, which splits the evTaskName value
' on "|" to build a startup script and to dispatch each piece on the server.
Imports System.Data.SqlClient
Imports TTSelector
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Web
Imports System.Web.Caching
Imports FW_Menus_ApplMenu
Imports BaseGridFAS
Imports WELNONOFRW.FRW.ValidationClass
Imports WELNONOFRW.FRW.DBClass
Imports Microsoft.VisualBasic.CollectionHelper
Imports System.Data
Imports System.Xml
Imports OM_FAS
Imports DAL_FAS
Imports WELNONO.FAS.DAL
Imports TTtext
Imports TTDateWeb
Imports WELNONOFRW.FRW.DateManagement
Imports BaseForm
Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills every control from row 0 of its table, so each table gets a blank row first when it is
    ''' empty; without that, Rows(0) would throw on a fresh dataset. A new row's columns hold
    ''' DBNull, which FnChkDBNull converts into the requested type.
    ''' </summary>
    Function FnRetriveFromDs() As Object
        Try
            ' The status labels come from the entity collection via FnRtnColValue, not from
            ' dsFlds.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim CustomRow, CustomRow1, CustomRow2, CustomRow3, CustomRow4, CustomRow6, CustomRow7, CustomRow8 As System.Data.DataRow

            ' The same empty-table guard appears before every Rows(0) read in this method and in
            ' FnClearDataset, keeping both methods working on exactly one row per table.
            If dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0 Then
                CustomRow = dsFlds.Tables("FAS_tTaskEntity").NewRow()
                dsFlds.Tables("FAS_tTaskEntity").Rows.Add(CustomRow)
            End If
            CustomRow6 = dsFlds.Tables("FAS_tTaskEntity").Rows(0)
            TXTTaskId.Text = FnChkDBNull(CustomRow6("TaskId"), "String")
            TXTTaskName.Text = FnChkDBNull(CustomRow6("TaskName"), "String")
            CBOBasedOn.ClearSelection()
            ' ClearSelection runs before the match is selected, so only the item whose value
            ' equals the stored BasedOn string ends up selected.
            CBOBasedOn.Items.FindByValue(CStr(FnChkDBNull(CustomRow6("BasedOn"), "String"))).Selected = True
            CBOTaskType.ClearSelection()
            CBOTaskType.Items.FindByValue(CStr(FnChkDBNull(CustomRow6("TaskType"), "String"))).Selected = True
            TXTQryTxt.Text = FnChkDBNull(CustomRow6("QryTxt"), "String")
            TXTPath.Text = FnChkDBNull(CustomRow6("Path"), "String")
            TXTCompName.Text = FnChkDBNull(CustomRow6("CompName"), "String")
            TXTCompNameSpace.Text = FnChkDBNull(CustomRow6("CompNameSpace"), "String")
            TXTCompClass.Text = FnChkDBNull(CustomRow6("CompClass"), "String")
            TXTCompFnName.Text = FnChkDBNull(CustomRow6("CompFnName"), "String")
            CBOCompFnRtnType.ClearSelection()
            CBOCompFnRtnType.Items.FindByValue(CStr(FnChkDBNull(CustomRow6("CompFnRtnType"), "String"))).Selected = True
            CustomRow6 = Nothing
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                CustomRow1 = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(CustomRow1)
            End If
            CustomRow7 = dsFlds.Tables("TBLCONTROL").Rows(0)
            ' The parameter grid has no table of its own here; its whole state (grid XML, totals
            ' XML, deleted rows and record count) lives as columns of the single TBLCONTROL row.
            GRDParamDet.GetGridXml = FnChkDBNull(CustomRow7("ParamDet_GrdXml"), "String")
            GRDParamDet.GetTotXml = FnChkDBNull(CustomRow7("ParamDet_TotXml"), "String")
            GRDParamDet.GetDelRows = FnChkDBNull(CustomRow7("ParamDet_DelRows"), "String")
            ' The record count is converted as Int32 rather than String, which is why
            ' FnClearDataset resets this column to 0 instead of "".
            GRDParamDet.GetRecCnt = FnChkDBNull(CustomRow7("ParamDet_GridRecCnt"), "Int32")
            HDNOprBrID.Value = FnChkDBNull(CustomRow7("OprBrID"), "String")
            CustomRow7 = Nothing
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                CustomRow2 = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(CustomRow2)
            End If
            CustomRow8 = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
            TXTPrmName.Text = FnChkDBNull(CustomRow8("PrmName"), "String")
            CBOPrmType.ClearSelection()
            CBOPrmType.Items.FindByValue(CStr(FnChkDBNull(CustomRow8("PrmType"), "String"))).Selected = True
            ' OptionalPrm and OutputPrm are stored as strings, and FnSetBlnValue turns them into
            ' the checkbox state.
            FnSetBlnValue(CHKOptionalPrm, FnChkDBNull(CustomRow8("OptionalPrm"), "String"))
            FnSetBlnValue(CHKOutputPrm, FnChkDBNull(CustomRow8("OutputPrm"), "String"))
            HDNPrmId.Value = FnChkDBNull(CustomRow8("PrmId"), "String")
            CustomRow8 = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                CustomRow3 = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(CustomRow3)
            End If
            Dim CustomRow9 As System.Data.DataRow
            CustomRow9 = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ' The hidden key value travels in its own one-row table, TBLCONTROLDEF, separate from
            ' the task header row.
            HDN_HDU_PK_ID.Value = FnChkDBNull(CustomRow9("HDU_PK_ID"), "String")
            CustomRow9 = Nothing

            ' TBLOMTASK gets a row before dsFlds is handed to FnGetOMTaskGroup, matching the guard
            ' used for the other tables.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                CustomRow4 = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(CustomRow4)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch Ex As Exception
            ' A bare Throw rethrows the caught exception with its original stack trace; every
            ' method in this class follows this pattern.
            Throw
        End Try
    End Function
    Function FnClearParentFrmCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets only the non-key controls, leaving TXTTaskId alone so the key can stay while the
    ''' details are wiped; FnClearKeyCtls clears the key separately.
    ''' </summary>
    Function FnClearCtls()
        Try
            TXTTaskName.Text = ""
            CBOBasedOn.ClearSelection()
            CBOTaskType.ClearSelection()
            TXTQryTxt.Text = ""
            TXTPath.Text = ""
            TXTCompName.Text = ""
            TXTCompNameSpace.Text = ""
            TXTCompClass.Text = ""
            TXTCompFnName.Text = ""
            CBOCompFnRtnType.ClearSelection()
            GRDParamDet.ClearGrid()
            TXTPrmName.Text = ""
            CBOPrmType.ClearSelection()
            ' Loading passes a string to FnSetBlnValue, while clearing passes False directly.
            FnSetBlnValue(CHKOptionalPrm, False)
            FnSetBlnValue(CHKOutputPrm, False)
            HDNPrmId.Value = ""
            HDN_HDU_PK_ID.Value = ""
        Catch Ex As Exception
            Throw
        End Try
    End Function
    Function FnClearParentFrmKeyCtls()
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
    Function FnClearKeyCtls()
        Try
            TXTTaskId.Text = ""
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Both page modes give focus to TXTTaskName, and only when it is enabled, so a disabled detail
    ''' section leaves focus where it was.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If TXTTaskName.Enabled Then SetFocus("TXTTaskName")
            Else
                If TXTTaskName.Enabled Then SetFocus("TXTTaskName")
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Like the other parent-form hooks, this is called by FnShowNonKeyFlds but has an empty body,
    ''' so it changes no control.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The Enabled flag is applied to every non-key input, including the parameter grid and both
    ''' checkboxes, so they always switch together.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            TXTTaskName.Enabled = Enabled
            CBOBasedOn.Enabled = Enabled
            CBOTaskType.Enabled = Enabled
            TXTQryTxt.Enabled = Enabled
            TXTPath.Enabled = Enabled
            TXTCompName.Enabled = Enabled
            TXTCompNameSpace.Enabled = Enabled
            TXTCompClass.Enabled = Enabled
            TXTCompFnName.Enabled = Enabled
            CBOCompFnRtnType.Enabled = Enabled
            GRDParamDet.Enabled = Enabled
            TXTPrmName.Enabled = Enabled
            CBOPrmType.Enabled = Enabled
            CHKOptionalPrm.Enabled = Enabled
            CHKOutputPrm.Enabled = Enabled
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' TXTTaskId is the only key input; FnShowNonKeyFlds passes it the opposite flag from the
    ''' detail controls.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTTaskId.Enabled = Enabled

        Catch Ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' TTFTXTTaskId is an HTML control, so it is disabled through Disabled (the inverse of
    ''' Enabled), and its look is switched by swapping its Class attribute.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTTaskId.Disabled = Not (Enabled)
            ' The old Class attribute is removed before a new one is added, so the element never
            ' carries a stale "find" or "finddisabled" value.
            TTFTXTTaskId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTTaskId.Attributes.Add("Class", "find")
            Else
                TTFTXTTaskId.Attributes.Add("Class", "finddisabled")
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' With SetXml True, copies column CtlName of row 0 of TableName into the hidden Hdnxml field;
    ''' with False it does nothing. The table must already hold a row.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Mirrors FnRetriveFromDs table by table, with the same empty-table guards, but writes blank
    ''' values into the dataset instead of reading them. Calling it and then FnRetriveFromDs
    ''' therefore shows an empty form.
    ''' </summary>
    Function FnClearDataset()
        Try
            Dim CustomRow, CustomRow1, CustomRow2, CustomRow3, CustomRow4, CustomRow6, CustomRow7, CustomRow8 As System.Data.DataRow
            If dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0 Then
                CustomRow = dsFlds.Tables("FAS_tTaskEntity").NewRow()
                dsFlds.Tables("FAS_tTaskEntity").Rows.Add(CustomRow)
            End If
            CustomRow6 = dsFlds.Tables("FAS_tTaskEntity").Rows(0)
            CustomRow6.Item("TaskId") = ""
            CustomRow6.Item("TaskName") = ""
            CustomRow6.Item("BasedOn") = ""
            CustomRow6.Item("TaskType") = ""
            CustomRow6.Item("QryTxt") = ""
            CustomRow6.Item("Path") = ""
            CustomRow6.Item("CompName") = ""
            CustomRow6.Item("CompNameSpace") = ""
            CustomRow6.Item("CompClass") = ""
            CustomRow6.Item("CompFnName") = ""
            CustomRow6.Item("CompFnRtnType") = ""
            CustomRow6 = Nothing
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                CustomRow1 = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(CustomRow1)
            End If
            CustomRow7 = dsFlds.Tables("TBLCONTROL").Rows(0)
            CustomRow7.Item("ParamDet_GrdXml") = ""
            CustomRow7.Item("ParamDet_TotXml") = ""
            CustomRow7.Item("ParamDet_DelRows") = ""
            ' Zero rather than an empty string, because FnRetriveFromDs reads this column back as
            ' Int32.
            CustomRow7.Item("ParamDet_GridRecCnt") = 0
            CustomRow7.Item("OprBrID") = ""
            CustomRow7 = Nothing
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then '// if no rows in the child table
                CustomRow2 = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(CustomRow2)   '// add a blank row in the child table in the dataset
            End If
            CustomRow8 = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0) '// get the blank row from the child table
            CustomRow8.Item("PrmName") = ""
            CustomRow8.Item("PrmType") = ""
            ' The checkbox columns are cleared to empty strings, which FnSetBlnValue receives when
            ' the form is reloaded.
            CustomRow8.Item("OptionalPrm") = ""
            CustomRow8.Item("OutputPrm") = ""
            CustomRow8.Item("PrmId") = ""
            CustomRow8 = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                CustomRow3 = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(CustomRow3)
            End If
            Dim CustomRow9 As System.Data.DataRow
            CustomRow9 = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            CustomRow9.Item("HDU_PK_ID") = ""
            CustomRow9 = Nothing
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                CustomRow4 = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(CustomRow4)
            End If
            ' The OM task data is reset by ProcClearOMTaskDS, after the guard above has made sure
            ' its table holds a row.
            ProcClearOMTaskDS(dsFlds)
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Puts the form into detail mode (ShwNonKeyflds True) or key mode (False). On a child page
    ''' every parent-form group is disabled whatever the flag; otherwise parent groups follow the
    ''' same split as this form. For example, True enables the detail inputs, disables TXTTaskId,
    ''' marks the find control "finddisabled" and focuses TXTTaskName.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            ' Key controls always get the opposite flag from the detail controls, so the key and
            ' the details are never editable at the same time.
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            ' IsSetFocus defaults to True; passing False changes enablement without moving the
            ' cursor.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The key-mode counterpart of FnFocusToFirstCtl: it focuses TXTTaskId only when that box is
    ''' enabled, in either page mode.
    ''' </summary>
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTTaskId.Enabled Then SetFocus("TXTTaskId")
            Else
                If TXTTaskId.Enabled Then SetFocus("TXTTaskId")
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves the form through the object layer. FnAssignToDataset runs first so that dsFlds
    ''' reflects the current control values before it is serialized. The blnAllowOverride flag goes
    ''' to FnSetToDB with the XML. Finally, FnExecuteTask runs whatever tasks the reply names.
    ''' </summary>
    Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text;
            ' at 2:05:09.5 pm the part after the spaces is "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrRetArrayList() As String '//declare array to get the result from the server
            ArrRetArrayList = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) '//function to call the SetToDB in the object layer
            ' Element 1 of the reply is XML that is parsed back into both ColnEntVar and dsFlds,
            ' replacing what was sent.
            objXmlMsg.FuncGetXMLString(ArrRetArrayList(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) '// to set the data from Xml to the dataset and the collection array 
            ' Element 0 of the reply array becomes the method's return value.
            FnExecuteValues = ArrRetArrayList(0)
            FnExecuteTask()
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip as FnExecuteValues, but it sends the control and event names to
    ''' FnCallFrmUIEvent and passes no override flag.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrRetArrayList() As String
            ArrRetArrayList = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(ArrRetArrayList(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = ArrRetArrayList(0)
            FnExecuteTask()
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other two round trips, this one does not call FnAssignToDataset first, so dsFlds
    ''' is sent exactly as it is currently held.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrRetArrayList() As String
            ArrRetArrayList = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(ArrRetArrayList(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = ArrRetArrayList(0)
            FnExecuteTask()
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits a "|"-separated task list and works in two modes. With FnName "FnExecuteTasks", the
    ''' input "OnDefault|OnQrySelect" returns
    ''' "FnExecuteTasks('OnDefault');FnExecuteTasks('OnQrySelect');". With FnName "", each piece
    ''' goes to FnExeCuteServerTasks and no string is built.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim strArr() As String
            Dim idx As Integer
            Dim intMaxIndex As Integer
            strArr = Split(Value, "|")
            intMaxIndex = strArr.Length - 1
            For idx = 0 To intMaxIndex
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp + FnName + "('" + strArr(idx) + "');"
                Else
                    FnExeCuteServerTasks(strArr(idx))
                End If
            Next
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves evTaskName into ViewState("ScrTaskName"). If it is not empty, the method registers a
    ''' script that calls FnExecuteTasks for each listed task, dispatches the same tasks on the
    ''' server, and then calls AsgnEntColintoStorage. When evTaskName is empty, nothing is
    ''' registered and no server task runs.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim StrExFunc As String
            If ViewState("ScrTaskName") <> "" Then
                StrExFunc = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                ' The two script keys let a postback call (IsFromPB True) and a normal call both
                ' register a script in one request. RegisterStartupScript keeps only the first
                ' script for any given key.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrExFunc)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrExFunc)
                End If
                ' The same list is split a second time with an empty function name, which switches
                ' FnSplitTaskGrp to server dispatch.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list that pairs each page control name with its display caption, one
    ''' Table element per control, sorted by PageCtlName. ParamDet has an empty caption, and
    ''' PGCaption holds the page heading.
    ''' </summary>
    Function FnXMLforCaption() As String  '// Function For Task 
        Try
            Return ("<DETAIL>" & _
                    "  <Table>" & _
                    "    <PageCtlName>BasedOn</PageCtlName>" & _
                    "    <PageCtlCaption>Based On</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>CompClass</PageCtlName>" & _
                    "    <PageCtlCaption>Class Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>CompFnName</PageCtlName>" & _
                    "    <PageCtlCaption>Function Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>CompFnRtnType</PageCtlName>" & _
                    "    <PageCtlCaption>Function Return Type</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>CompName</PageCtlName>" & _
                    "    <PageCtlCaption>Component Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>CompNameSpace</PageCtlName>" & _
                    "    <PageCtlCaption>Namespace Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OprBrID</PageCtlName>" & _
                    "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OptionalPrm</PageCtlName>" & _
                    "    <PageCtlCaption>Optional Parameter</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>OutputPrm</PageCtlName>" & _
                    "    <PageCtlCaption>Output Parameter</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>ParamDet</PageCtlName>" & _
                    "    <PageCtlCaption />" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>Path</PageCtlName>" & _
                    "    <PageCtlCaption>Component Path</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PGCaption</PageCtlName>" & _
                    "    <PageCtlCaption>Task Entity Details</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PrmId</PageCtlName>" & _
                    "    <PageCtlCaption>Parameter Id</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PrmName</PageCtlName>" & _
                    "    <PageCtlCaption>Parameter Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>PrmType</PageCtlName>" & _
                    "    <PageCtlCaption>Parameter Type</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>QryTxt</PageCtlName>" & _
                    "    <PageCtlCaption>SP Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>TaskId</PageCtlName>" & _
                    "    <PageCtlCaption>Task Id</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>TaskName</PageCtlName>" & _
                    "    <PageCtlCaption>Task Name</PageCtlCaption>" & _
                    "  </Table>" & _
                    "  <Table>" & _
                    "    <PageCtlName>TaskType</PageCtlName>" & _
                    "    <PageCtlCaption>Task Type</PageCtlCaption>" & _
                    "  </Table>" & _
                    "</DETAIL>")


        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives each piece of a split task list. It matches the named cases and runs no code for
    ''' them; a name matching no case is also ignored without error.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            Select Case TaskName
                Case "OnCompSelect"
                Case "OnDefault", "OnQrySelect", "OnSPSelect"

            End Select
        Catch Ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
