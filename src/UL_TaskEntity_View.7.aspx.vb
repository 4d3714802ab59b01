' Moves one task record between the page's controls and a DataSet, dsFlds, that holds five tables
' of one row each, and sends that DataSet to a server layer for saving, fetching or deleting.
' FnInitDataset must run before the other methods, because they look up tables by name and always
' work on row 0. FnAssignToDataset copies controls into the rows. FnRetriveFromDs copies the rows
' back into controls. Each database function refreshes dsFlds from the controls, stamps evDateTime
' and sends the string built by objXmlMsg to objOMan. It then parses the reply back into
' ColnEntVar and dsFlds and finally calls FnExecuteTask(False).
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI

Imports System.ComponentModel
Imports System.Web

Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

#Region "Function for Declarations of all Local variables"
    ''' <summary>
    ''' Stores a one-letter action code in Session("ParentPgAction"). It uses the first character of
    ''' ViewState("OprtnTagTemp") when that is set, otherwise the first character of the evOprtnTag
    ''' column value, and maps "G" to "N". For example, "GX" gives "N" and "E1" gives "E". Under VB
    ''' string comparison an empty ViewState string equals Nothing, so it also falls back to
    ''' evOprtnTag.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reverses FnAsgnSessionVar by writing the stored action code into ToolTxt and evOprtnTag. It
    ''' then calls FnAssignToDataset, so dsFlds also reflects the current controls.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    'DB server comunication part
    Public Function FnSaveValues()
        ' Three slots (0 to 2). Slot 0 becomes the return value and slot 1 is the reply string
        ' that is parsed back.
        Dim RetArr(2) As String
        Try
            ' Runs first so the outgoing string is built from what is on the page now, not from
            ' the last reply.
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text
            ' such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            ' Only the save path passes blnAllowOverride, and it uses FnSetToDB rather than
            ' FnFetchFrmDB.
            RetArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply replaces values in ColnEntVar and dsFlds, and error text goes to
            ' StrRtnErrMsg. Controls change only when FnRetriveFromDs runs afterwards.
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = RetArr(0)

            ' Runs after the reply is parsed, so it sees the returned values rather than the
            ' submitted ones.
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same pipeline as FnSaveValues but with FnFetchFrmDB and no override flag. It returns reply
    ''' slot 0.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim RetArr(2) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            RetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = RetArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Body matches FnRetValues line for line. Any difference in what comes back must come from the
    ''' values already in ColnEntVar or on the controls when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim RetArr(2) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            RetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = RetArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch pipeline as FnRetValues. The request differs only by the state present before the
    ''' call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Dim RetArr(2) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            RetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = RetArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch pipeline as FnRetValues. Only the page and entity state at call time tell this
    ''' request apart.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Dim RetArr(2) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            RetArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = RetArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same pipeline with FnDeleteFrmDB. The reply is still parsed into dsFlds, so the dataset
    ''' holds whatever the server returns after the delete.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Dim RetArr(2) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Date.Now.Date, Global_asax.DateFormat) & "  " & Date.Now.TimeOfDay.ToString, False)
            RetArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(RetArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = RetArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function for Initialisation of all Dataset and variables "

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named "DETAIL" and gives each table one empty row. Any
    ''' data held in the previous dsFlds is dropped.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            'to initialise dataset
            dsFlds = New DataSet
            Dim Row As DataRow
            Dim Cols As DataColumnCollection
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("FAS_tTaskEntity")
            ' The row is added before the columns. Columns added later still appear in it, holding
            ' DBNull, which is why FnRetriveFromDs reads every value through FnChkDBNull.
            Row = dsFlds.Tables("FAS_tTaskEntity").NewRow() : dsFlds.Tables("FAS_tTaskEntity").Rows.Add(Row)
            Cols = dsFlds.Tables("FAS_tTaskEntity").Columns
            With Cols
                .Add("TaskId", Type.GetType("System.String"))
                .Add("TaskName", Type.GetType("System.String"))
                .Add("TaskType", Type.GetType("System.String"))
                .Add("QryTxt", Type.GetType("System.String"))
                .Add("Path", Type.GetType("System.String"))
                .Add("CompName", Type.GetType("System.String"))
                .Add("CompNameSpace", Type.GetType("System.String"))
                .Add("CompClass", Type.GetType("System.String"))
                .Add("CompFnName", Type.GetType("System.String"))
                .Add("CompFnRtnType", Type.GetType("System.String"))
            End With

            ' Holds the parameter grid's state and the hidden branch value rather than entity
            ' fields.
            dsFlds.Tables.Add("TBLCONTROL")
            Row = dsFlds.Tables("TBLCONTROL").NewRow() : dsFlds.Tables("TBLCONTROL").Rows.Add(Row)
            Cols = dsFlds.Tables("TBLCONTROL").Columns
            With Cols
                .Add("ParamDet_GrdXml", Type.GetType("System.String"))
                .Add("ParamDet_TotXml", Type.GetType("System.String"))
                .Add("ParamDet_DelRows", Type.GetType("System.String"))
                ' The only non-string column. FnRetriveFromDs reads it with the "Int32" type name
                ' to match.
                .Add("ParamDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("OprBrID", Type.GetType("System.String"))

            End With

            dsFlds.Tables.Add("FAS_tTaskPrmEntity")
            Row = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow() : dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(Row)
            Cols = dsFlds.Tables("FAS_tTaskPrmEntity").Columns
            With Cols
                .Add("PrmName", Type.GetType("System.String"))
                .Add("PrmType", Type.GetType("System.String"))
                .Add("OptionalPrm", Type.GetType("System.String"))
                .Add("OutputPrm", Type.GetType("System.String"))
                .Add("PrmId", Type.GetType("System.String"))

            End With

            ' One column, filled from and restored to HDN_HDU_PK_ID.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            Row = dsFlds.Tables("TBLCONTROLDEF").NewRow() : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(Row)
            Cols = dsFlds.Tables("TBLCONTROLDEF").Columns
            With Cols
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With

            ' No control writes these columns directly. ProcClearOMTaskDS and FnGetOMTaskGroup
            ' receive the whole dsFlds and work on this table.
            dsFlds.Tables.Add("TBLOMTASK")
            Row = dsFlds.Tables("TBLOMTASK").NewRow() : dsFlds.Tables("TBLOMTASK").Rows.Add(Row)
            Cols = dsFlds.Tables("TBLOMTASK").Columns
            With Cols
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies controls into row 0 of each table. Every database call runs it first, so the outgoing
    ''' data always matches the page.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim Row, CntrlRow, PrmFldDetRow, ColPrmDetRow, TblFldHdrRow As DataRow

            'for detail table of page
            If dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0 Then
                ' Recreates row 0 when a table is empty, so the Rows(0) lookup below cannot go out
                ' of range.
                Row = dsFlds.Tables("FAS_tTaskEntity").NewRow() : dsFlds.Tables("FAS_tTaskEntity").Rows.Add(Row)
            End If
            Row = dsFlds.Tables("FAS_tTaskEntity").Rows(0)
            Row.Item("TaskId") = TXTTaskId.Text
            Row.Item("TaskName") = VLBTaskName.Text
            Row.Item("TaskType") = VLBTaskType.Text
            Row.Item("QryTxt") = VLBQryTxt.Text
            Row.Item("Path") = VLBPath.Text
            Row.Item("CompName") = VLBCompName.Text
            Row.Item("CompNameSpace") = VLBCompNameSpace.Text
            Row.Item("CompClass") = VLBCompClass.Text
            Row.Item("CompFnName") = VLBCompFnName.Text
            Row.Item("CompFnRtnType") = VLBCompFnRtnType.Text
            Row = Nothing

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                CntrlRow = dsFlds.Tables("TBLCONTROL").NewRow() : dsFlds.Tables("TBLCONTROL").Rows.Add(CntrlRow)
            End If
            CntrlRow = dsFlds.Tables("TBLCONTROL").Rows(0)
            'To map the hidden fileds to dataset
            CntrlRow.Item("ParamDet_GrdXml") = GRDParamDet.GetGridXml
            ' Together with the line above, stores the grid's XML, total XML, deleted-row list and
            ' record count. FnRetriveFromDs writes these four values back into GRDParamDet.
            CntrlRow.Item("ParamDet_TotXml") = GRDParamDet.GetTotXml
            CntrlRow.Item("ParamDet_DelRows") = GRDParamDet.GetDelRows
            CntrlRow.Item("ParamDet_GridRecCnt") = GRDParamDet.GetRecCnt
            CntrlRow.Item("OprBrID") = HDNOprBrID.Value
            CntrlRow = Nothing

            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                PrmFldDetRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow() : dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(PrmFldDetRow)
            End If
            PrmFldDetRow = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
            PrmFldDetRow.Item("PrmName") = VLBPrmName.Text
            PrmFldDetRow.Item("PrmType") = VLBPrmType.Text
            ' Checkbox states pass through FnRtnBlnValue into string columns. FnSetBlnValue turns
            ' them back into checkbox states when reading.
            PrmFldDetRow.Item("OptionalPrm") = FnRtnBlnValue(CHKOptionalPrm)
            PrmFldDetRow.Item("OutputPrm") = FnRtnBlnValue(CHKOutputPrm)
            PrmFldDetRow.Item("PrmId") = HDNPrmId.Value
            PrmFldDetRow = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                TblFldHdrRow = dsFlds.Tables("TBLCONTROLDEF").NewRow() : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TblFldHdrRow)
            End If
            TblFldHdrRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            TblFldHdrRow.Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            TblFldHdrRow = Nothing
            ' Only makes sure TBLOMTASK has a row. The row gets no control values here.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ColPrmDetRow = dsFlds.Tables("TBLOMTASK").NewRow() : dsFlds.Tables("TBLOMTASK").Rows.Add(ColPrmDetRow)
            End If

            ' Runs last, after every table has its row, and receives the whole DataSet.
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The reverse of FnAssignToDataset. It fills status labels from column values, then sets each
    ''' control from row 0, adding an empty row first if a table is empty. FnChkDBNull gets the
    ''' column's type name, so DBNull in fresh rows does not reach the controls.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' Status labels come from FnRtnColValue rather than dsFlds, so they update even when
            ' the tables are empty.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            'for detail table of page
            Dim Row As DataRow
            Dim CntrlRow As DataRow
            Dim PrmFldDetRow As DataRow
            Dim TblFldHdrRow As DataRow
            Dim ColPrmDetRow As DataRow
            If dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0 Then
                Row = dsFlds.Tables("FAS_tTaskEntity").NewRow() : dsFlds.Tables("FAS_tTaskEntity").Rows.Add(Row)
            End If
            Row = dsFlds.Tables("FAS_tTaskEntity").Rows(0)
            TXTTaskId.Text = FnChkDBNull(Row.Item("TaskId"), "String")
            VLBTaskName.Text = FnChkDBNull(Row.Item("TaskName"), "String")
            VLBTaskType.Text = FnChkDBNull(Row.Item("TaskType"), "String")
            VLBQryTxt.Text = FnChkDBNull(Row.Item("QryTxt"), "String")
            VLBPath.Text = FnChkDBNull(Row.Item("Path"), "String")
            VLBCompName.Text = FnChkDBNull(Row.Item("CompName"), "String")
            VLBCompNameSpace.Text = FnChkDBNull(Row.Item("CompNameSpace"), "String")
            VLBCompClass.Text = FnChkDBNull(Row.Item("CompClass"), "String")
            VLBCompFnName.Text = FnChkDBNull(Row.Item("CompFnName"), "String")
            VLBCompFnRtnType.Text = FnChkDBNull(Row.Item("CompFnRtnType"), "String")
            Row = Nothing

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                CntrlRow = dsFlds.Tables("TBLCONTROL").NewRow() : dsFlds.Tables("TBLCONTROL").Rows.Add(CntrlRow)
            End If
            CntrlRow = dsFlds.Tables("TBLCONTROL").Rows(0)

            'To map the Dataset fileds to hidden fields 
            GRDParamDet.GetGridXml = FnChkDBNull(CntrlRow.Item("ParamDet_GrdXml"), "String")
            ' Restores the grid's hidden state saved by FnAssignToDataset, one value per property.
            GRDParamDet.GetTotXml = FnChkDBNull(CntrlRow.Item("ParamDet_TotXml"), "String")
            GRDParamDet.GetDelRows = FnChkDBNull(CntrlRow.Item("ParamDet_DelRows"), "String")
            ' Passed as "Int32" to match the column type set in FnInitDataset.
            GRDParamDet.GetRecCnt = FnChkDBNull(CntrlRow.Item("ParamDet_GridRecCnt"), "Int32")
            HDNOprBrID.Value = FnChkDBNull(CntrlRow.Item("OprBrID"), "String")
            CntrlRow = Nothing

            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                PrmFldDetRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow() : dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(PrmFldDetRow)
            End If
            PrmFldDetRow = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
            VLBPrmName.Text = FnChkDBNull(PrmFldDetRow.Item("PrmName"), "String")
            VLBPrmType.Text = FnChkDBNull(PrmFldDetRow.Item("PrmType"), "String")
            ' The stored string goes to FnSetBlnValue, which sets the checkbox.
            Call FnSetBlnValue(CHKOptionalPrm, FnChkDBNull(PrmFldDetRow.Item("OptionalPrm"), "String"))
            Call FnSetBlnValue(CHKOutputPrm, FnChkDBNull(PrmFldDetRow.Item("OutputPrm"), "String"))
            HDNPrmId.Value = FnChkDBNull(PrmFldDetRow.Item("PrmId"), "String")
            PrmFldDetRow = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                TblFldHdrRow = dsFlds.Tables("TBLCONTROLDEF").NewRow() : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TblFldHdrRow)
            End If
            TblFldHdrRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(TblFldHdrRow.Item("HDU_PK_ID"), "String")
            TblFldHdrRow = Nothing
            ' Ensures a TBLOMTASK row exists before FnGetOMTaskGroup reads it.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ColPrmDetRow = dsFlds.Tables("TBLOMTASK").NewRow() : dsFlds.Tables("TBLOMTASK").Rows.Add(ColPrmDetRow)
            End If
            ' Called after every control has been filled, with the whole DataSet.
            Call FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "CLear,Enable Functions for controls"
    ''' <summary>
    ''' Empty body, so calling it changes nothing. The same holds for the other empty ParentFrm
    ''' methods and FnEnableBtnCtls.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Blanks every non-key control, the parameter grid and both checkboxes. It leaves TXTTaskId,
    ''' which FnClearKeyCtls clears, and HDNOprBrID.
    ''' </summary>
    Public Function FnClearCtls()
        'Place all ClearCtls here
        Try
            VLBTaskName.Text = ""
            VLBTaskType.Text = ""
            VLBQryTxt.Text = ""
            VLBPath.Text = ""
            VLBCompName.Text = ""
            VLBCompNameSpace.Text = ""
            VLBCompClass.Text = ""
            VLBCompFnName.Text = ""
            VLBCompFnRtnType.Text = ""
            ' The grid is reset through its own method, not through the hidden XML values.
            GRDParamDet.ClearGrid()
            VLBPrmName.Text = ""
            VLBPrmType.Text = ""
            ' Checkboxes are cleared by passing False to FnSetBlnValue. FnRetriveFromDs passes the
            ' stored string instead.
            Call FnSetBlnValue(CHKOptionalPrm, False)
            Call FnSetBlnValue(CHKOutputPrm, False)
            HDNPrmId.Value = ""
            HDN_HDU_PK_ID.Value = ""
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls()
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears only the key field, so a caller can reset the key without losing the detail fields.
    ''' </summary>
    Public Function FnClearKeyCtls()
        'Place all ClearKeyCtls here
        Try
            TXTTaskId.Text = ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Either branch sets focus to VLBTaskName only when that control is enabled, so a disabled
    ''' form keeps its current focus.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        'No Need to touch
        Try
            If IsChildPage = True Then
                If VLBTaskName.Enabled = True Then
                    SetFocus("VLBTaskName")
                End If
            Else
                If VLBTaskName.Enabled = True Then
                    SetFocus("VLBTaskName")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the same controls FnClearCtls clears, except HDNPrmId and HDN_HDU_PK_ID.
    ''' The key field is handled by FnEnableKeyCtls.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        'Place All EnableCtls Here
        Try
            VLBTaskName.Enabled = Enabled
            VLBTaskType.Enabled = Enabled
            VLBQryTxt.Enabled = Enabled
            VLBPath.Enabled = Enabled
            VLBCompName.Enabled = Enabled
            VLBCompNameSpace.Enabled = Enabled
            VLBCompClass.Enabled = Enabled
            VLBCompFnName.Enabled = Enabled
            VLBCompFnRtnType.Enabled = Enabled
            GRDParamDet.Enabled = Enabled
            VLBPrmName.Enabled = Enabled
            VLBPrmType.Enabled = Enabled
            CHKOptionalPrm.Enabled = Enabled
            CHKOutputPrm.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        'not Required 
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
            'No Need to touch
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only TXTTaskId is a key control on this page.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        'Place All EnableKeyCtls Here
        Try
            TXTTaskId.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    'BEGIN: Enabling and Disabling of Sub Key Sub Ctrl
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The lookup control next to TXTTaskId uses Disabled, so the flag is inverted. Removing
    ''' "Class" before adding it leaves exactly one of "find" or "finddisabled" on the control.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        'Place All EnableSubKeyCtls Here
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

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        'No Need to touch
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Empty body, so there are no sub controls to toggle.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        'Place All EnableSubCtls Here
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies row 0's value in column CtlName of table TableName into Hdnxml, but only when SetXml
    ''' is True. False does nothing. For example, ("ParamDet_GrdXml", "TBLCONTROL", True) puts the
    ''' stored grid XML into Hdnxml. A table or column name that does not exist raises an error,
    ''' which is rethrown.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
