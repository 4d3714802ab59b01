' Keeps a form for one task/branch link record in step with the page-level DataSet dsFlds.
' FnInitDataset builds dsFlds with four one-row tables: record fields, grid and hidden values, a
' key holder, and a control-behaviour table. Each back-end operation (save, retrieve,
' unauthorised, history, draft, delete) runs the same order: FnAssignToDataset copies controls
' into dsFlds, evDateTime gets the current time, dsFlds goes out through objXmlMsg to an objOMan
' call, the second returned string is read back into dsFlds, the first is returned, and
' FnExecuteTask(False) runs. FnRetriveFromDs pushes row 0 of each table back into the controls,
' and Session("ParentPgAction") carries the operation letter between pages.
#Region " Imports"

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports system.web
Imports System.Collections.Generic


#End Region
Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region

#Region "Fill combobox"

    ''' <summary>
    ''' Rebuilds a dropdown from the list that objOMan returns for strPurpose and keeps the old
    ''' selection if its value is still in the new list. Each row adds one item. With two or more
    ''' columns, column 0 is the text and column 1 the value, so a row ("Morning", "X1") shows
    ''' Morning and posts X1. With one column, that column serves as both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try

            Dim strComboText As String = "<Select>"
            Dim strComboValue As String = ""
            Dim dsRes As DataSet
            Dim intRowCount As Integer
            Dim intSelect As Integer

            ' The time is set before the XML request is built, so the request carries the current
            ' date, then two spaces, then the time of day.
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsRes = objTDll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            ' The old value must be read before Items.Clear at the next step, because clearing
            ' discards the selection.
            If Not IsNothing(ctrlName.SelectedItem) Then 'CV3.0 changes
                strComboText = ctrlName.SelectedItem.Text '.ToString
                strComboValue = ctrlName.SelectedItem.Value '.ToString
            End If

            ctrlName.Items.Clear()
            ' The "<Select>" item with an empty value always goes first, so a list with no result
            ' rows still has one item. FnAssignToDataset relies on that when it reads
            ' SelectedItem.
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            ' With no table or no rows, only the placeholder remains.
            If dsRes.Tables.Count > 0 Then
                With dsRes.Tables(0)
                    If .Rows.Count > 0 Then
                        intRowCount = .Rows.Count - 1
                        For intSelect = 0 To intRowCount ' CV3.0
                            If (.Columns.Count > 1) Then
                                ctrlName.Items.Add(New ListItem(.Rows(intSelect)(0), .Rows(intSelect)(1))) 'CV3.0
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(intSelect)(0), .Rows(intSelect)(0))) 'CV3.0
                            End If
                        Next
                    End If
                End With
            End If

            'Changed to avoid the combo box control errors
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strComboValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strComboValue, "String")).Selected = True

        Catch
            Throw
        End Try
    End Function
#End Region


#Region " Change Col Value In Any Rowdata in DS "
    ''' <summary>
    ''' Parses an XML string into a DataSet and sets every column of its first table to
    ''' MappingType.Element. GetXml then writes each value as a child element, so an attribute A="1"
    ''' comes out as &lt;A&gt;1&lt;/A&gt;. Blank or whitespace-only input returns "" without
    ''' parsing.
    ''' </summary>
    Private Function FnChangeAttribute(ByVal HdnCtlName As String) As String
        Try
            If Not Trim(HdnCtlName) = "" Then
                Dim ClmPar As DataColumn
                Dim dsTmp As New DataSet
                dsTmp = objTDll.FnXMLToDS(HdnCtlName, "")
                For Each ClmPar In dsTmp.Tables(0).Columns
                    ClmPar.ColumnMapping = MappingType.Element
                Next
                ' Tables(0).DataSet is dsTmp itself, so the whole DataSet is serialised, not only
                ' the first table.
                HdnCtlName = dsTmp.Tables(0).DataSet.GetXml
            Else
                HdnCtlName = ""
            End If
            Return HdnCtlName
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Retrieve Key Field Values From Session For UL-Procedure On PageLoad"


    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Part 3 goes to TXTBrId, part 4 selects the CBOExecTime item
    ''' with that value, and part 2 picks the toolbar mode. For parts "a","b","C","101","X1":
    ''' TXTBrId gets 101, X1 is selected if listed, ToolTxt gets C, and FnToolbarActions gets "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intStr As Integer
            Dim strArrKeyField() As String = Split(KeyWords, StrSeperator)
            Dim MaxCnt As Integer = strArrKeyField.Length - 1
            ' The loop starts at index 3, so with four or fewer parts it stops early or never
            ' runs. Parts past index 4 are ignored by the Select Case.
            For intStr = 3 To MaxCnt
                Select Case intStr
                    Case 3
                        TXTBrId.Text = strArrKeyField(3).ToString
                    Case 4
                        ' The selection is cleared first, so a value missing from the list leaves
                        ' nothing selected instead of the old choice.
                        CBOExecTime.ClearSelection()
                        If Not IsNothing(CBOExecTime.Items.FindByValue(strArrKeyField(4).ToString)) Then CBOExecTime.Items.FindByValue(strArrKeyField(4).ToString).Selected = True
                End Select
            Next
            Dim strInpType As String
            If strArrKeyField.Length > 2 Then
                strInpType = strArrKeyField(2)
                Select Case strInpType
                    ' Mode "C" keeps C in ToolTxt but passes "M" to the toolbar.
                    Case "C"
                        ToolTxt.Value = strArrKeyField(2)
                        'Store this key for retrieval
                        Me.FnToolbarActions("M", True)
                    ' An empty mode part becomes "Z" in both ToolTxt and the toolbar call.
                    Case ""
                        ToolTxt.Value = "Z"
                        'Store this key for add
                        Me.FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = strArrKeyField(2)
                        'Store this key for add
                        Me.FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts, ToolTxt is set to "Z" without calling
                ' FnToolbarActions.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function


#End Region


#Region " Procedure for Returning Values "


    ''' <summary>
    ''' Picks a one-letter action for the parent page. It uses ViewState("OprtnTagTemp") when set,
    ''' otherwise the evOprtnTag column. A leading "G" maps to "N", and any other value keeps its
    ''' first letter, so "GET" gives N and "AUTH" gives A.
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
                If Left(Me.FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(Me.FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reverses FnAsgnSessionVar. The session letter goes into ToolTxt and evOprtnTag, then
    ''' FnAssignToDataset refreshes dsFlds from the controls, so the tag is in place before the next
    ''' serialisation.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = CType(Session("ParentPgAction"), String)
            Me.FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            Me.FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Save Fields Values"
    ' Save Functions Start Here
    Public Function FnSaveValues()
        ' FnSetToDB receives blnAllowOverride along with the record XML. FnSaveValues has no
        ' declared type, so it returns the first result string as Object.
        Try
            Dim strRtnVal() As String
            ' Controls are copied in first so the XML holds current form values. Without this step
            ' the previous round's values would be sent.
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The second result string is unpacked back into dsFlds, refreshing the page state
            ' before FnExecuteTask sees it.
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Retrieve Fields Values"
    ''' <summary>
    ''' Fetches the record for the current key values through FnFetchFrmDB and returns the first
    ''' result string, after loading the second into dsFlds.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim strRtnVal() As String
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Get Unauthorised Values of Selected Record"
    ' Get Authorised Functions Start Here
    Public Function FnGetUnauthorised() As String
        ' The body matches FnRetValues call for call. Any difference in result comes from state
        ' already held in dsFlds or ColnEntVar when it is called.
        Try
            Dim strRtnVal() As String
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get History Values of a Record"
    ' Get Authorised Functions Start Here
    Public Function FnGetHistoryValues() As String
        ' Same call sequence as FnRetValues; only state set before the call can change what comes
        ' back.
        Try
            Dim strRtnVal() As String
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get Draft Values of a Record"
    ' Get Authorised Functions Start Here
    Public Function FnGetDraftValues() As String
        ' Same call sequence as FnRetValues; only state set before the call can change what comes
        ' back.
        Try
            Dim strRtnVal() As String
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Delete Field Values"

    ''' <summary>
    ''' Uses FnDeleteFrmDB but still reads the returned XML back into dsFlds, so the page shows
    ''' whatever the back end returns after the delete.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim strRtnVal() As String
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strRtnVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(strRtnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strRtnVal(0)
            Me.FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Initialize Dataset"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL. Each table gets its one row before its
    ''' columns, and the new columns start as DBNull in that row. Table and column names must match
    ''' those read by FnAssignToDataset and FnRetriveFromDs, which index by name.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim dtbTmp As DataColumnCollection
            Dim drwNew As DataRow
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("FAS_tTaskBrLink")
            drwNew = dsFlds.Tables("FAS_tTaskBrLink").NewRow
            dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(drwNew)
            dtbTmp = dsFlds.Tables("FAS_tTaskBrLink").Columns
            With dtbTmp
                .Add("DBrId", Type.GetType("System.String"))
                .Add("BrId", Type.GetType("System.String"))
                .Add("ExecTime", Type.GetType("System.String"))
                .Add("TaskId", Type.GetType("System.String"))
                .Add("Purpose", Type.GetType("System.String"))
                .Add("StartDt", Type.GetType("System.String"))
                .Add("EndDt", Type.GetType("System.String"))
                .Add("SeqNo", Type.GetType("System.String"))
                .Add("Predec", Type.GetType("System.String"))
                .Add("Success", Type.GetType("System.String"))
            End With
            dtbTmp = Nothing
            dsFlds.Tables.Add("TBLCONTROL")
            drwNew = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drwNew)
            dtbTmp = dsFlds.Tables("TBLCONTROL").Columns
            With dtbTmp
                .Add("TaskDetails_GrdXml", Type.GetType("System.String"))
                .Add("TaskDetails_TotXml", Type.GetType("System.String"))
                .Add("TaskDetails_DelRows", Type.GetType("System.String"))
                ' The grid record count is the only Int32 column; every other column is a string.
                .Add("TaskDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("FreqDet", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
            End With
            dtbTmp = Nothing
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drwNew = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drwNew)
            dtbTmp = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dtbTmp
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With
            dtbTmp = Nothing
            ' Holds per-control settings (enable, visible, read-only, row hide, clear, focus) in
            ' one row. ProcClearOMTaskDS and FnGetOMTaskGroup receive the whole DataSet.
            dsFlds.Tables.Add("TBLOMTASK")
            drwNew = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drwNew)
            dtbTmp = dsFlds.Tables("TBLOMTASK").Columns
            With dtbTmp
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
            dtbTmp = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Assign the values from the form"
    ''' <summary>
    ''' Copies control values into row 0 of each table. A row is re-added to any table that has
    ''' none, so Rows(0) never fails even if a row was removed after FnInitDataset.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim drw, drwCtr, drwCtrDef As DataRow
            Dim drwOMTask As DataRow
            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                drw = dsFlds.Tables("FAS_tTaskBrLink").NewRow
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(drw)
            End If
            With dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
                .Item("DBrId") = DTXTBrId.Text
                .Item("BrId") = TXTBrId.Text
                ' The list needs at least one item, because a DropDownList with items reports its
                ' first item when nothing is chosen. FnFillcombo's placeholder meets that.
                .Item("ExecTime") = CBOExecTime.SelectedItem.Value
                .Item("TaskId") = VLBTaskId.Text
                .Item("Purpose") = VLBPurpose.Text
                .Item("StartDt") = VLBStartDt.Text
                .Item("EndDt") = VLBEndDt.Text
                .Item("SeqNo") = VLBSeqNo.Text
                .Item("Predec") = VLBPredec.Text
                .Item("Success") = VLBSuccess.Text
            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drwCtr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drwCtr)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("TaskDetails_GrdXml") = GRDTaskDetails.GetGridXml
                .Item("TaskDetails_TotXml") = GRDTaskDetails.GetTotXml
                .Item("TaskDetails_DelRows") = GRDTaskDetails.GetDelRows
                .Item("TaskDetails_GridRecCnt") = GRDTaskDetails.GetRecCnt
                .Item("FreqDet") = HDNFreqDet.Value
                .Item("OprBrID") = HDNOprBrID.Value
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drwCtrDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drwCtrDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drwOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drwOMTask)
            End If
            ' Runs only after TBLOMTASK is known to have a row.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Populate form from dataset "
    ''' <summary>
    ''' The reverse of FnAssignToDataset. Status text comes from the ev* values, then each column of
    ''' row 0 passes through FnChkDBNull with the target type name before reaching its control.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            Dim drw, drwCtr, drwCtrDef As DataRow
            Dim drwOMTask As DataRow
            sbRecStatus.InnerText = Me.FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = Me.FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = Me.FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = Me.FnRtnColValue("evModifiedDate")

            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                drw = dsFlds.Tables("FAS_tTaskBrLink").NewRow
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(drw)
            End If
            With dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
                DTXTBrId.Text = FnChkDBNull(.Item("DBrId"), "String")
                TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                CBOExecTime.ClearSelection()
                ' FindByValue returns Nothing for a value not in the list, so the stored ExecTime
                ' must be a listed value. An empty value matches the placeholder.
                CBOExecTime.Items.FindByValue(FnChkDBNull(.Item("ExecTime"), "String")).Selected = True
                VLBTaskId.Text = FnChkDBNull(.Item("TaskId"), "String")
                VLBPurpose.Text = FnChkDBNull(.Item("Purpose"), "String")
                VLBStartDt.Text = FnChkDBNull(.Item("StartDt"), "String")
                VLBEndDt.Text = FnChkDBNull(.Item("EndDt"), "String")
                VLBSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "String")
                VLBPredec.Text = FnChkDBNull(.Item("Predec"), "String")
                VLBSuccess.Text = FnChkDBNull(.Item("Success"), "String")

            End With
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drwCtr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drwCtr)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDTaskDetails.GetGridXml = FnChkDBNull(.Item("TaskDetails_GrdXml"), "String")
                GRDTaskDetails.GetTotXml = FnChkDBNull(.Item("TaskDetails_TotXml"), "String")
                GRDTaskDetails.GetDelRows = FnChkDBNull(.Item("TaskDetails_DelRows"), "String")
                GRDTaskDetails.GetRecCnt = FnChkDBNull(.Item("TaskDetails_GridRecCnt"), "Int32")
                HDNFreqDet.Value = FnChkDBNull(.Item("FreqDet"), "String")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drwCtrDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drwCtrDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drwOMTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drwOMTask)
            End If
            ' Runs last, after every table is sure to have a row and the controls are filled.
            Me.FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear all child form control values "


    ''' <summary>
    ''' Empty body; calling it changes nothing.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears the grid and the detail fields only. Key fields (DTXTBrId, TXTBrId, CBOExecTime) are
    ''' left alone and handled by FnClearKeyCtls, so a key can stay while its details are wiped.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            GRDTaskDetails.ClearGrid()

            VLBTaskId.Text = ""
            VLBPurpose.Text = ""
            VLBStartDt.Text = ""
            VLBEndDt.Text = ""
            VLBSeqNo.Text = ""
            VLBPredec.Text = ""
            VLBSuccess.Text = ""

            HDNFreqDet.Value = ""
            HDNOprBrID.Value = ""
            HDN_HDU_PK_ID.Value = ""
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Clear all transaction key control values "

    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears the branch key fields. The combo is deselected rather than emptied, so its items stay
    ''' for a later FindByValue in FnRetriveFromDs.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            DTXTBrId.Text = ""
            TXTBrId.Text = ""

            'Changed to avoid the combo box control errors
            CBOExecTime.ClearSelection()
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function To Set Focus On Any Control On Page Load "
    ''' <summary>
    ''' Both branches do the same thing: focus goes to VLBTaskId only when it is enabled, whatever
    ''' IsChildPage holds.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If VLBTaskId.Enabled = True Then
                    SetFocus("VLBTaskId")
                End If
            Else
                If VLBTaskId.Enabled = True Then
                    SetFocus("VLBTaskId")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable Child Form Controls "

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' BTNFrequency is an HTML control with Disabled rather than Enabled, so the flag is inverted.
    ''' FnEnableBtnCtls sets the same button, so whichever runs last decides its state.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDTaskDetails.Enabled = Enabled
            VLBTaskId.Enabled = Enabled
            VLBPurpose.Enabled = Enabled
            BTNFrequency.Disabled = Not Enabled
            VLBStartDt.Enabled = Enabled
            VLBEndDt.Enabled = Enabled
            VLBSeqNo.Enabled = Enabled
            VLBPredec.Enabled = Enabled
            VLBSuccess.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable Child Form Button Control "

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            BTNFrequency.Disabled = Not Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable Child Form Transaction Key Controls "

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles only TXTBrId and CBOExecTime; DTXTBrId is not touched here.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBrId.Enabled = Enabled
            CBOExecTime.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Enable Sub Key fields for Child pages"

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Enables the find trigger next to TXTBrId and swaps its CSS class between "find" and
    ''' "finddisabled".
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            TTFTXTBrId.Disabled = Not Enabled
            ' The attribute is removed before adding, so the class holds exactly one of the two
            ' names rather than keeping the old one.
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

#End Region


End Class
End Namespace
