' Moves the fields of a task-to-branch link form between the page's web controls and the DataSet
' dsFlds, which is sent as XML through objOMan to save, fetch or delete records. FnInitDataset
' builds dsFlds with four named tables of one row each. FnAssignToDataset copies the controls into
' those rows, and FnRetriveFromDs copies them back. Every data operation runs the same steps: copy
' the controls, stamp evDateTime, serialize ColnEntVar and dsFlds, call objOMan, load element 1 of
' the reply back into them, return element 0, then call FnExecuteTask(False). The toolbar action
' letter is passed between requests in ToolTxt and Session("ParentPgAction").
Imports System.Collections.Generic
Imports System.Web.UI.WebControls
Imports TTclassesHelper
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls


Imports System.Web

Imports System.Web.Configuration

Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add

    Inherits System.Web.UI.Page

#Region " Code to handle DropDownList "


    ''' <summary>
    ''' Rebuilds a DropDownList from the list that objOMan.FnRtnListItem returns for strPurpose. The
    ''' user's earlier choice is kept when its value is still in the new list.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, _
                                 ByVal strPurpose As String)
        Try
            Dim dsUsers As DataSet
            Dim rowCurrGrp As Integer
            Dim rowIniGrp As Integer
            Dim dtTemp As DataTable
            Dim dctr As Integer
            Dim strSelectedTxt As String = "<Select>"
            Dim strSelectedVal As String = ""

            ' The request XML is built from ColnEntVar and dsFlds, so the current time and form
            ' state travel with the list request. The stamp is the formatted date, two spaces,
            ' then the time of day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)

            dsUsers = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            ' The old text and value are read before Items.Clear, because clearing the list
            ' discards the selection.
            If Not IsNothing(ctrlName.SelectedItem) Then

                strSelectedTxt = ctrlName.SelectedItem.Text
                strSelectedVal = ctrlName.SelectedItem.Value
            End If

            ctrlName.Items.Clear()

            ' The placeholder with an empty value always comes first, so the list is never empty
            ' even when the reply holds no table or no rows.
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsUsers.Tables.Count > 0 Then
                dtTemp = dsUsers.Tables(0)
                If dtTemp.Rows.Count > 0 Then
                    rowIniGrp = 0
                    rowCurrGrp = dtTemp.Rows.Count - 1

                    For dctr = rowIniGrp To rowCurrGrp
                        ' With two or more columns, column 0 is the display text and column 1 the
                        ' value; for example a row ("Daily", "D") shows Daily and posts D. With a
                        ' single column, that column is used for both.
                        If dtTemp.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dtTemp.Rows(dctr)(0), dtTemp.Rows(dctr)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dtTemp.Rows(dctr)(0), dtTemp.Rows(dctr)(0)))
                        End If
                    Next dctr
                End If
                dtTemp = Nothing
            End If

            ' An item is marked only if the saved value is found. Otherwise nothing is marked and
            ' the DropDownList shows its first entry, the placeholder.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strSelectedVal, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strSelectedVal, "String")).Selected = True
        Catch

            Throw

        End Try
    End Function

#End Region
    ''' <summary>
    ''' Parses the XML string into a DataSet and sets every column of its first table to element
    ''' mapping. It then returns the regenerated XML, so values held as attributes come back as
    ''' child elements. Blank or whitespace-only input returns an empty string without parsing.
    ''' </summary>
    Private Function FnChangeAttribute(ByVal HdnCtlName As String) As String
        Try

            If Trim(HdnCtlName) <> "" Then
                Dim dsChangeAttri As New DataSet
                Dim dtctrChangeAttri As DataColumn
                dsChangeAttri = objTdll.FnXMLToDS(HdnCtlName, "")
                For Each dtctrChangeAttri In dsChangeAttri.Tables(0).Columns
                    dtctrChangeAttri.ColumnMapping = System.Data.MappingType.Element
                Next

                HdnCtlName = dsChangeAttri.Tables(0).DataSet.GetXml

            Else
                HdnCtlName = ""
            End If

            Return HdnCtlName

        Catch

            Throw
        End Try
    End Function


#Region " Function to set value for Control and modify when clicked in List from MIS "
    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Part 2 is the toolbar action, part 3 the branch id and part
    ''' 4 the ExecTime value. The loop starts at index 3 and stops at the last part, so only parts
    ''' that exist are applied and any part after 4 is ignored. For example, five parts ending in
    ''' "M", "B01", "10" set TXTBrId to B01, select ExecTime 10 and run action M.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intCtr As Integer
            Dim intIniArray As Integer
            Dim intCurrArray As Integer
            Dim strKeyWords() As String
            strKeyWords = Split(KeyWords, StrSeperator, -1)
            intCurrArray = strKeyWords.Length - 1
            For intCtr = 3 To intCurrArray
                Select Case intCtr
                    Case 3
                        TXTBrId.Text = strKeyWords(3).ToString
                    Case 4
                        ' The selection is cleared first, so a value that is not in the list
                        ' leaves nothing marked instead of the old choice.
                        CBOExecTime.ClearSelection()
                        If Not IsNothing(CBOExecTime.Items.FindByValue(strKeyWords(4).ToString)) Then CBOExecTime.Items.FindByValue(strKeyWords(4).ToString).Selected = True
                End Select
            Next
            If strKeyWords.Length > 2 Then
                ' "C" keeps C in ToolTxt but runs toolbar action M. An empty action becomes Z, and
                ' any other letter passes through unchanged.
                Select Case strKeyWords(2)
                    Case "C"
                        ToolTxt.Value = strKeyWords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = strKeyWords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts, ToolTxt is set to Z but FnToolbarActions is not
                ' called.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Function to Process actions while coming to this page "
    ''' <summary>
    ''' Stores the first letter of the operation tag in Session("ParentPgAction").
    ''' ViewState("OprtnTagTemp") is used when present, otherwise the evOprtnTag value. A leading G
    ''' is stored as N; for example "GX" gives N and "M1" gives M.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                If Left(Me.ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(Me.ViewState("OprtnTagTemp"), 1)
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
    ''' Does the reverse of FnAsgnSessionVar, which is the writer of ParentPgAction shown here. The
    ''' stored letter goes into ToolTxt and evOprtnTag, and then dsFlds is refreshed from the
    ''' controls.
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
#End Region

#Region "Function to Save values"

    ''' <summary>
    ''' FnAssignToDataset must run first so the XML sent to FnSetToDB reflects what is on screen.
    ''' blnAllowOverride is passed through with it. Reply element 1 is loaded back into ColnEntVar
    ''' and dsFlds, with error text in StrRtnErrMsg. Element 0 becomes the return value.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function to Retrieve values "

    ''' <summary>
    ''' Follows the same path as FnSaveValues, but calls FnFetchFrmDB and does not pass the override
    ''' flag.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Function to Retrieve values for unauthorised records "

    ''' <summary>
    ''' The body matches FnRetValues, so what comes back depends only on the state in ColnEntVar and
    ''' dsFlds when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Function to Retrieve values for History "

    ''' <summary>
    ''' Same body as FnRetValues. Any difference in the records returned comes from the values
    ''' already set in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Function to Retrieve values for Modify In Draft or Modify In Draft record "

    ''' <summary>
    ''' Same body as FnRetValues. The result depends on the current ColnEntVar and dsFlds state.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to delete a record "
    ''' <summary>
    ''' Follows the same path as the fetch methods but calls FnDeleteFrmDB. The reply is still
    ''' loaded back into ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim arrMessage() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            arrMessage = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrMessage(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrMessage(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function To Initialise Datasets and controls"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL. It holds four tables, and each starts with
    ''' exactly one row. Every other method here looks these tables up by name, so this must run
    ''' before them.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim dtRow As DataRow
            Dim dtCol As DataColumnCollection

            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("FAS_tTaskBrLink")
            ' The row is added before the columns. Each column added afterwards still appears in
            ' the row, holding DBNull until a value is assigned.
            dtRow = dsFlds.Tables("FAS_tTaskBrLink").NewRow
            dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(dtRow)
            dtCol = dsFlds.Tables("FAS_tTaskBrLink").Columns
            With dtCol
                .Add("DBrId", Type.GetType("System.String"))
                .Add("BrId", Type.GetType("System.String"))
                .Add("ExecTime", Type.GetType("System.String"))
                .Add("DTaskId", Type.GetType("System.String"))
                .Add("TaskId", Type.GetType("System.String"))
                .Add("Purpose", Type.GetType("System.String"))
                .Add("StartDt", Type.GetType("System.String"))
                .Add("EndDt", Type.GetType("System.String"))
                ' SeqNo, Predec and Success are Double, matching the "Double" type name
                ' FnRetriveFromDs passes when reading them back.
                .Add("SeqNo", Type.GetType("System.Double"))
                .Add("Predec", Type.GetType("System.Double"))
                .Add("Success", Type.GetType("System.Double"))
            End With
            dtCol = Nothing


            dsFlds.Tables.Add("TBLCONTROL")
            dtRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dtRow)
            dtCol = dsFlds.Tables("TBLCONTROL").Columns
            With dtCol

                ' This table carries the grid's XML, totals, deleted rows and row count, plus two
                ' hidden field values, so grid state survives the round trip through objOMan.
                .Add("TaskDetails_GrdXml", Type.GetType("System.String"))
                .Add("TaskDetails_TotXml", Type.GetType("System.String"))
                .Add("TaskDetails_DelRows", Type.GetType("System.String"))
                .Add("TaskDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("FreqDet", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
            End With
            dtCol = Nothing

            dsFlds.Tables.Add("TBLCONTROLDEF")
            dtRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtRow)
            dtCol = dsFlds.Tables("TBLCONTROLDEF").Columns

            With dtCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With
            dtCol = Nothing




            ' One row of per-control settings. ProcClearOMTaskDS and FnGetOMTaskGroup are given
            ' the whole dataset after this row exists.
            dsFlds.Tables.Add("TBLOMTASK")
            dtRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dtRow)
            dtCol = dsFlds.Tables("TBLOMTASK").Columns
            With dtCol
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
            dtCol = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to assign values to dataset"

    ''' <summary>
    ''' Writes every control into row 0 of its table. If a table has lost its rows, an empty row is
    ''' added first, so row 0 always exists before it is written.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim dtrFAStTaskBrLink As DataRow
            Dim dtrTBLCONTROL As DataRow
            Dim dtrTBLCONTROLDEF As DataRow
            Dim dtrTBLOMTASK As DataRow

            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                dtrFAStTaskBrLink = dsFlds.Tables("FAS_tTaskBrLink").NewRow
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(dtrFAStTaskBrLink)
            End If
            With dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
                .Item("DBrId") = DTXTBrId.Text
                .Item("BrId") = TXTBrId.Text
                ' CBOExecTime must hold at least one item, because a DropDownList with items
                ' always reports one as selected. With FnFillcombo's placeholder selected,
                ' ExecTime is stored as an empty string.
                .Item("ExecTime") = CBOExecTime.SelectedItem.Value
                .Item("DTaskId") = DTXTTaskId.Text
                .Item("TaskId") = TXTTaskId.Text
                .Item("Purpose") = TXTPurpose.Text
                .Item("StartDt") = TTDStartDt.Text
                .Item("EndDt") = TTDEndDt.Text
                .Item("SeqNo") = TTNSeqNo.NumericValue
                .Item("Predec") = TTNPredec.NumericValue
                .Item("Success") = TTNSuccess.NumericValue
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dtrTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dtrTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's state is stored as strings plus an Int32 count; FnRetriveFromDs
                ' pushes these values back into the grid.
                .Item("TaskDetails_GrdXml") = GRDTaskDetails.GetGridXml
                .Item("TaskDetails_TotXml") = GRDTaskDetails.GetTotXml
                .Item("TaskDetails_DelRows") = GRDTaskDetails.GetDelRows
                .Item("TaskDetails_GridRecCnt") = GRDTaskDetails.GetRecCnt
                .Item("FreqDet") = HDNFreqDet.Value
                .Item("OprBrID") = HDNOprBrID.Value
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dtrTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            End With


            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dtrTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dtrTBLOMTASK)
            End If
            ' Called only after every table is known to have a row, so it receives a complete
            ' dataset.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Procedure to Retrieve values from DS and assign it to respective Controls"
    ''' <summary>
    ''' Mirrors FnAssignToDataset in the other direction. First the status-bar texts are filled from
    ''' ColnEntVar. Then each column of row 0 is passed through FnChkDBNull with its type name
    ''' before it reaches a control.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim dtrFAStTaskBrLink As DataRow
            Dim dtrTBLCONTROL As DataRow
            Dim dtrTBLCONTROLDEF As DataRow
            Dim dtrTBLOMTASK As DataRow

            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                dtrFAStTaskBrLink = dsFlds.Tables("FAS_tTaskBrLink").NewRow
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(dtrFAStTaskBrLink)
            End If

            With dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
                DTXTBrId.Text = FnChkDBNull(.Item("DBrId"), "String")
                TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                CBOExecTime.ClearSelection()
                ' CBOExecTime must already contain the stored ExecTime value. FindByValue returns
                ' Nothing otherwise, setting Selected then raises an exception, and the Catch
                ' rethrows it.
                CBOExecTime.Items.FindByValue(FnChkDBNull(.Item("ExecTime"), "String")).Selected = True
                DTXTTaskId.Text = FnChkDBNull(.Item("DTaskId"), "String")
                TXTTaskId.Text = FnChkDBNull(.Item("TaskId"), "String")
                TXTPurpose.Text = FnChkDBNull(.Item("Purpose"), "String")
                TTDStartDt.Text = FnChkDBNull(.Item("StartDt"), "String")
                TTDEndDt.Text = FnChkDBNull(.Item("EndDt"), "String")
                TTNSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "Double")
                TTNPredec.Text = FnChkDBNull(.Item("Predec"), "Double")
                TTNSuccess.Text = FnChkDBNull(.Item("Success"), "Double")
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dtrTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dtrTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDTaskDetails.GetGridXml = FnChkDBNull(.Item("TaskDetails_GrdXml"), "String")
                GRDTaskDetails.GetTotXml = FnChkDBNull(.Item("TaskDetails_TotXml"), "String")
                GRDTaskDetails.GetDelRows = FnChkDBNull(.Item("TaskDetails_DelRows"), "String")
                ' The count is read with the Int32 type name, matching the column type set in
                ' FnInitDataset.
                GRDTaskDetails.GetRecCnt = FnChkDBNull(.Item("TaskDetails_GridRecCnt"), "Int32")
                HDNFreqDet.Value = FnChkDBNull(.Item("FreqDet"), "String")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dtrTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dtrTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dtrTBLOMTASK)
            End If
            ' Runs after the TBLOMTASK row is ensured, like ProcClearOMTaskDS in
            ' FnAssignToDataset.
            FnGetOMTaskGroup(dsFlds)


        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Code to Modify Controls while Clearing"

#Region "Procedure to Clear Parent Form Controls"
    ''' <summary>
    ''' The Try block is empty, so calling this has no effect.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Clear Controls"
    ''' <summary>
    ''' Clears the grid and the non-key fields only. TXTBrId, DTXTBrId, CBOExecTime and HDNOprBrID
    ''' keep their values; FnClearKeyCtls clears the ExecTime selection separately.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            GRDTaskDetails.ClearGrid()
            DTXTTaskId.Text = ""
            TXTTaskId.Text = ""
            TXTPurpose.Text = ""
            TTDStartDt.Text = ""
            TTDEndDt.Text = ""
            TTNSeqNo.Text = ""
            TTNPredec.Text = ""
            TTNSuccess.Text = ""
            HDNFreqDet.Value = ""
            HDN_HDU_PK_ID.Value = ""

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Clear Parent Form Key Controls"
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Clear Key Controls"
    ''' <summary>
    ''' Only the ExecTime selection is cleared here; the branch id text is left as it is.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            CBOExecTime.ClearSelection()
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "Code to set focus"

#Region "Function To Set Cusror on the First Control of Page"
    ''' <summary>
    ''' Both branches do the same thing, so focus goes to TXTTaskId whenever it is enabled, whether
    ''' or not IsChildPage is set, and otherwise stays where it is.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try

            If IsChildPage Then
                If TXTTaskId.Enabled = True Then
                    SetFocus("TXTTaskId")
                End If
            Else
                If TXTTaskId.Enabled = True Then
                    SetFocus("TXTTaskId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region


#End Region

#Region "Code to Modify Controls while Enabling & Disabling"

#Region "Procedure to Enable Parent Form Controls"
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Enable Controls"
    ''' <summary>
    ''' BTNFrequency is an HTML control that exposes Disabled rather than Enabled, so the flag is
    ''' inverted for it. The key controls TXTBrId and CBOExecTime are not touched.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDTaskDetails.Enabled = Enabled
            TXTTaskId.Enabled = Enabled
            TXTPurpose.Enabled = Enabled
            BTNFrequency.Disabled = Not (Enabled)
            TTDStartDt.Enabled = Enabled
            TTDEndDt.Enabled = Enabled
            TTNSeqNo.Enabled = Enabled
            TTNPredec.Enabled = Enabled
            TTNSuccess.Enabled = Enabled

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Enable Parent Form Button Controls"
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Enable Button Controls"
    ''' <summary>
    ''' Toggles only BTNFrequency, using the same inversion as FnEnableCtls.
    ''' </summary>
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            BTNFrequency.Disabled = Not (Enabled)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure to Enable Parent Form Key Controls"
    ''' <summary>
    ''' The Try block is empty, so this method, like the other parent-form enable methods, changes
    ''' nothing.
    ''' </summary>
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw

        End Try
    End Function
#End Region
#End Region
End Class
End Namespace
