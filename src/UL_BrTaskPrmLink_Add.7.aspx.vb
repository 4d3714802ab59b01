' Moves a branch–task parameter link record between the form controls and an in-memory DataSet
' (dsFlds), and sends that DataSet as XML to a backend manager to save, fetch or delete it.
' FnInitDataset must build dsFlds first, because every other method indexes its tables by name.
' FnAssignToDataset copies controls into row 0 of each table before any backend call.
' FnRetriveFromDs copies row 0 back into the controls. ProcRetKeyFldValFrmSes and the
' session-variable pair set the key fields and the toolbar mode that drive which operation the
' page performs.
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports Resources
Imports TTapplicationTier
Imports TTServerControls
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Configuration
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Web.Mail
Imports System.Collections.Generic


Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

#Region "Task Specific Functions"


    ''' <summary>
    ''' Splits KeyWords on StrSeperator and uses fields by position: fields 3, 4 and 5 fill branch
    ''' id, task id and execution time, and field 2 picks the toolbar mode. For example, six fields
    ''' [_, _, "E", "01", "T5", "X"] set TXTBrId to "01" and TXTTaskId to "T5", select item "X" if
    ''' it exists, set ToolTxt to "E" and call FnToolbarActions("E", True).
    ''' </summary>
    Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try

            Dim i, CntrlPos As Integer
            Dim arrKeyWords As String()
            arrKeyWords = Split(KeyWords, StrSeperator)
            CntrlPos = arrKeyWords.Length - 1

            ' The loop runs only up to the last index, so a key string with fewer fields leaves
            ' the later controls unchanged, and fields past index 5 are ignored.
            For i = 3 To CntrlPos
                Select Case i

                    Case 3
                        TXTBrId.Text = arrKeyWords(3).ToString()


                    Case 4
                        TXTTaskId.Text = arrKeyWords(4).ToString()


                    Case 5
                        ' The selection is cleared first, so a value with no matching item leaves
                        ' the list with nothing selected instead of keeping the old choice.
                        CBOExecTime.ClearSelection()
                        If Not IsNothing(CBOExecTime.Items.FindByValue(arrKeyWords(5).ToString())) Then CBOExecTime.Items.FindByValue(arrKeyWords(5).ToString()).Selected = True

                End Select
            Next
            If arrKeyWords.Length > 2 Then
                Select Case arrKeyWords(2)

                    ' For "C", ToolTxt keeps "C" but the toolbar is driven with "M".
                    Case "C"
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions("M", True)
                    ' An empty mode field is treated as "Z" both for ToolTxt and for the toolbar
                    ' action.
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three fields, ToolTxt is set to "Z" but no toolbar action is run.
                ToolTxt.Value = "Z"
            End If


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first character of the operation tag in Session("ParentPgAction"), where
    ''' FnRetSessionVar reads it back. A leading "G" is stored as "N".
    ''' </summary>
    Function FnAsgnSessionVar()
        Try


            ' A tag held in ViewState takes precedence over the evOprtnTag column value.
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
    ''' Restores the mode saved by FnAsgnSessionVar into ToolTxt and the evOprtnTag column. It then
    ''' resyncs the dataset from the controls so a later backend call carries current values.
    ''' </summary>
    Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Syncs controls into dsFlds, stamps the time, serialises ColnEntVar and dsFlds to XML and
    ''' sends them with blnAllowOverride. Element 1 of the reply goes back through FuncGetXMLString
    ''' with the same objects, element 0 is returned, and then FnExecuteTask(False) runs.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeOfDay text
            ' such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objXmlDoc = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' Assigning to the function name sets the return value without leaving. FnExecuteTask
            ' still runs afterwards.
            FnSaveValues = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues but uses FnFetchFrmDB and passes no override flag. Element 0
    ''' of the reply is returned as a String.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            objXmlDoc = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnRetValues = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The request is built and sent exactly as in FnRetValues, through the same fetch call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objXmlDoc = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetUnauthorised = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same steps and same fetch call as FnRetValues. Only the method name differs in the code
    ''' shown.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objXmlDoc = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same steps and same fetch call as FnRetValues.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objXmlDoc = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the common pattern but sends the XML through FnDeleteFrmDB. The dataset is still
    ''' refreshed from the reply before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim objXmlDoc As String()
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objXmlDoc = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(objXmlDoc(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = objXmlDoc(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named "DETAIL" holding five tables, each given exactly
    ''' one row. Call it before any method that reads or writes dsFlds.
    ''' </summary>
    Function FnInitDataset()
        Try
            Dim dtCol As DataColumnCollection
            Dim drRow As DataRow
            dsFlds = New DataSet()
            dsFlds.DataSetName = "DETAIL"
            'Add First Table to dataset
            dsFlds.Tables.Add("FAS_tTaskPrmLink")
            drRow = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
            ' The row is added before the columns exist. Columns added afterwards start as DBNull
            ' in that row, which is why FnRetriveFromDs reads every value through FnChkDBNull.
            dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(drRow)

            'Get Columns collection object  of Dataset
            dtCol = dsFlds.Tables("FAS_tTaskPrmLink").Columns
            'Add Unique Columns to Collection
            With dtCol
                .Add("DBrId", Type.GetType("System.String"))
                .Add("BrId", Type.GetType("System.String"))
                .Add("DTaskId", Type.GetType("System.String"))
                .Add("TaskId", Type.GetType("System.String"))
                .Add("ExecTime", Type.GetType("System.String"))
                .Add("PrmId", Type.GetType("System.String"))
                .Add("Prmvalue", Type.GetType("System.String"))
                .Add("TskBrLnk_FK", Type.GetType("System.String"))

            End With


            'Add Second Table to dataset
            'Store control attribute values
            dsFlds.Tables.Add("TBLCONTROL")
            drRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drRow)

            'Get Columns collection object  of Dataset
            dtCol = dsFlds.Tables("TBLCONTROL").Columns
            'Add Unique Columns to Collection
            With dtCol
                .Add("PrmDet_GrdXml", Type.GetType("System.String"))
                .Add("PrmDet_TotXml", Type.GetType("System.String"))
                .Add("PrmDet_DelRows", Type.GetType("System.String"))
                ' The only non-string column. The grid record count is stored as Int32 and read
                ' back with the "Int32" conversion.
                .Add("PrmDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("Note", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))

            End With

            'Add Table to dataset
            dsFlds.Tables.Add("FAS_tTaskPrmEntity")
            drRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
            dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drRow)

            'Get Columns collection object  of Dataset
            dtCol = dsFlds.Tables("FAS_tTaskPrmEntity").Columns
            'Add Unique Columns to Collection
            With dtCol
                .Add("PrmName", Type.GetType("System.String"))
                .Add("OptionalPrm", Type.GetType("System.String"))
                .Add("OutputPrm", Type.GetType("System.String"))
            End With

            'To Add  Fields to Dataset to keep track of the Control Validations defined at Definitions Level
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drRow)

            'Get Columns collection object  of Dataset
            dtCol = dsFlds.Tables("TBLCONTROLDEF").Columns
            'Add Unique Columns to Collection
            With dtCol
                ' A single column that carries HDN_HDU_PK_ID between the page and the dataset.
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With

            'To Add  Fields to Dataset to keep track of the Control Validations defined at OM Task level
            dsFlds.Tables.Add("TBLOMTASK")
            drRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drRow)

            'Get Columns collection object  of Dataset
            dtCol = dsFlds.Tables("TBLOMTASK").Columns
            'Add Unique Columns to Collection
            With dtCol
                ' FnAssignToDataset does not fill these columns from controls. The row is handed
                ' to ProcClearOMTaskDS and FnGetOMTaskGroup instead.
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

    'To Assign Values to Dataset
    Function FnAssignToDataset()
        Try

            ' Each table is used only through its first row. A missing row is recreated first, so
            ' writes through Rows(0) do not fail on an emptied table.
            Dim drParent, drControl As DataRow, drPrmLink, drPrmEntity, drHdu, drOMTask As DataRow
            'To Create a Blank Row if no rows have been defined till now
            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                drParent = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(drParent)
            End If
            'Assign Values from Page to DataSet
            drPrmLink = dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)
            drPrmLink("DBrId") = DTXTBrId.Text
            drPrmLink("BrId") = TXTBrId.Text
            drPrmLink("DTaskId") = DTXTTaskId.Text
            drPrmLink("TaskId") = TXTTaskId.Text
            ' The value of the selected item is read directly, so an execution time must be
            ' selected when this runs.
            drPrmLink("ExecTime") = CBOExecTime.SelectedItem.Value
            drPrmLink("PrmId") = LBLPrmId.Text
            drPrmLink("Prmvalue") = TXTPrmvalue.Text
            drPrmLink("TskBrLnk_FK") = HDNTskBrLnk_FK.Value
            drPrmLink = Nothing
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If
            ' drParent holds the TBLCONTROL row here, and drControl later holds the
            ' FAS_tTaskPrmEntity row. Go by the table names, not the variable names.
            drParent = dsFlds.Tables("TBLCONTROL").Rows(0)
            ' The grid's XML, totals, deleted rows and record count travel inside the dataset, so
            ' the backend receives grid changes along with the header fields.
            drParent("PrmDet_GrdXml") = GRDPrmDet.GetGridXml
            drParent("PrmDet_TotXml") = GRDPrmDet.GetTotXml
            drParent("PrmDet_DelRows") = GRDPrmDet.GetDelRows
            drParent("PrmDet_GridRecCnt") = GRDPrmDet.GetRecCnt
            drParent("Note") = LBLNote.Text
            drParent("OprBrID") = HDNOprBrID.Value
            drParent = Nothing
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                drPrmEntity = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drPrmEntity)
            End If
            drControl = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)

            drControl("PrmName") = LBLPrmName.Text
            drControl("OptionalPrm") = LBLOptionalPrm.Text
            drControl("OutputPrm") = LBLOutputPrm.Text
            drControl = Nothing
            'To Check if Dataset is already having a datarow created. If not then add a blank record
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drHdu = dsFlds.Tables("TBLCONTROLDEF").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drHdu)
            End If
            'Dataset Table Control
            drHdu = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            drHdu("HDU_PK_ID") = HDN_HDU_PK_ID.Value

            drHdu = Nothing
            'To Check if Dataset is already having a datarow created. If not then add a blank record
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            ' Runs only after the TBLOMTASK row is guaranteed to exist, so the callee always gets
            ' a dataset with that row.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    'To Assign Values from Dataset to Controls
    Function FnRetriveFromDs()
        ' The reverse of FnAssignToDataset. It first shows record status fields from
        ' FnRtnColValue, then loads row 0 of each table into the matching controls.
        Try

            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")


            Dim drParent, drControl As DataRow, drPrmLink, drPrmEntity As DataRow, drHdu, drOMTask As DataRow
            'To Create a Blank Row if no rows have been defined till now
            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                drParent = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(drParent)
            End If
            drPrmLink = dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)

            DTXTBrId.Text = FnChkDBNull(drPrmLink("DBrId"), "String")
            TXTBrId.Text = FnChkDBNull(drPrmLink("BrId"), "String")
            DTXTTaskId.Text = FnChkDBNull(drPrmLink("DTaskId"), "String")
            TXTTaskId.Text = FnChkDBNull(drPrmLink("TaskId"), "String")
            CBOExecTime.ClearSelection()

            ' Clearing first keeps only one item selected. The result of FindByValue is used
            ' directly, so the stored value is expected to match an item.
            CBOExecTime.Items.FindByValue(FnChkDBNull(drPrmLink("ExecTime"), "String")).Selected = True
            LBLPrmId.Text = FnChkDBNull(drPrmLink("PrmId"), "String")
            TXTPrmvalue.Text = FnChkDBNull(drPrmLink("Prmvalue"), "String")
            HDNTskBrLnk_FK.Value = FnChkDBNull(drPrmLink("TskBrLnk_FK"), "String")
            drPrmLink = Nothing
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If
            drParent = dsFlds.Tables("TBLCONTROL").Rows(0)
            GRDPrmDet.GetGridXml = FnChkDBNull(drParent("PrmDet_GrdXml"), "String")
            GRDPrmDet.GetTotXml = FnChkDBNull(drParent("PrmDet_TotXml"), "String")
            GRDPrmDet.GetDelRows = FnChkDBNull(drParent("PrmDet_DelRows"), "String")
            ' The record count is converted with the "Int32" type name, matching the column type
            ' set in FnInitDataset.
            GRDPrmDet.GetRecCnt = FnChkDBNull(drParent("PrmDet_GridRecCnt"), "Int32")
            LBLNote.Text = FnChkDBNull(drParent("Note"), "String")
            HDNOprBrID.Value = FnChkDBNull(drParent("OprBrID"), "String")


            drParent = Nothing
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                drPrmEntity = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(drPrmEntity)
            End If
            drControl = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
            LBLPrmName.Text = FnChkDBNull(drControl("PrmName"), "String")
            LBLOptionalPrm.Text = FnChkDBNull(drControl("OptionalPrm"), "String")
            LBLOutputPrm.Text = FnChkDBNull(drControl("OutputPrm"), "String")
            drControl = Nothing

            'To Check if Dataset is already having a datarow created. If not then add a blank record
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drHdu = dsFlds.Tables("TBLCONTROLDEF").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drHdu)
            End If
            'Dataset Table Control
            drHdu = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(drHdu("HDU_PK_ID"), "String")

            drHdu = Nothing

            'To Check if Dataset is already having a datarow created. If not then add a blank record
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                'Add a Blank Row for the First Time
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            ' Called once TBLOMTASK has a row, mirroring the ProcClearOMTaskDS call on the save
            ' side.
            FnGetOMTaskGroup(dsFlds)


        Catch
            Throw
        End Try
    End Function


    Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Clears the grid and the non-key fields. LBLNote, HDNOprBrID and the key controls are left
    ''' unchanged.
    ''' </summary>
    Function FnClearCtls()
        Try

            GRDPrmDet.ClearGrid()
            LBLPrmId.Text = ""
            LBLPrmName.Text = ""
            TXTPrmvalue.Text = ""
            LBLOptionalPrm.Text = ""
            LBLOutputPrm.Text = ""
            HDNTskBrLnk_FK.Value = ""
            HDN_HDU_PK_ID.Value = ""


        Catch
            Throw
        End Try
    End Function



    Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Clears the task id fields and the execution time selection. Both branch id fields keep their
    ''' values.
    ''' </summary>
    Function FnClearKeyCtls()
        Try

            DTXTTaskId.Text = ""
            TXTTaskId.Text = ""
            CBOExecTime.ClearSelection()

        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Focus goes to TXTPrmvalue whenever it is enabled, whether or not IsChildPage is set.
    ''' Otherwise focus is left unchanged.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try

            If IsChildPage Then
                If TXTPrmvalue.Enabled Then
                    SetFocus("TXTPrmvalue")
                End If
            Else
                If TXTPrmvalue.Enabled Then
                    SetFocus("TXTPrmvalue")
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Toggles the grid and detail fields together. TXTPrmvalue's state decides whether
    ''' FnFocusToFirstCtl sets focus.
    ''' </summary>
    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

            GRDPrmDet.Enabled = Enabled
            LBLPrmId.Enabled = Enabled
            LBLPrmName.Enabled = Enabled
            TXTPrmvalue.Enabled = Enabled
            LBLOptionalPrm.Enabled = Enabled
            LBLOutputPrm.Enabled = Enabled
            LBLNote.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function


    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function


    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function


    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Toggles only the editable key controls. DTXTBrId and DTXTTaskId are left as they are.
    ''' </summary>
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try

            TXTBrId.Enabled = Enabled
            TXTTaskId.Enabled = Enabled
            CBOExecTime.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function


    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' These lookup controls use Disabled, so the flag is inverted. Their CSS class is swapped
    ''' between "find" and "finddisabled" to match.
    ''' </summary>
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrId.Disabled = Not (Enabled)
            TTFTXTTaskId.Disabled = Not (Enabled)
            ' The old class is removed before a new one is added, so repeated calls do not stack
            ' class values.
            TTFTXTBrId.Attributes.Remove("Class")
            TTFTXTTaskId.Attributes.Remove("Class")

            If Enabled Then
                TTFTXTBrId.Attributes.Add("Class", "find")
                TTFTXTTaskId.Attributes.Add("Class", "find")
            Else
                TTFTXTBrId.Attributes.Add("Class", "finddisabled")
                TTFTXTTaskId.Attributes.Add("Class", "finddisabled")
            End If

        Catch
            Throw
        End Try
    End Function


    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function


    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Only the SetXml = True path does anything: it copies column CtlName from row 0 of TableName
    ''' into Hdnxml. With False the call changes nothing. The named table and column must exist in
    ''' dsFlds.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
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
