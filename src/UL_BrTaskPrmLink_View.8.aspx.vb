Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Collections.Generic
Imports OM_FAS
Imports WELNONOFRW
Imports TTtext.FRW
Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Splits KeyWords on StrSeperator and reads it by position: element 2 is the toolbar action
    ''' code, elements 3, 4 and 5 are branch id, task id and execution time. For example, with "~"
    ''' as the separator, "a~b~C~B1~T1~X" sets TXTBrId to B1 and TXTTaskId to T1, selects item X if
    ''' it exists, stores C in ToolTxt and drives the toolbar with "M".
    ''' </summary>
    Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) ' Breaking the keywords based on seperator
        Try
            Dim StrRtnKeyFldVals() As String
            StrRtnKeyFldVals = Split(KeyWords, StrSeperator)
            Dim i As Integer
            ' The loop starts at 3, so elements 0 to 2 are not bound to controls here. Elements
            ' beyond index 5 fall through the Select and are ignored; a shorter string simply
            ' fills fewer controls.
            For i = 3 To StrRtnKeyFldVals.Length - 1
                Select Case i
                    Case 3
                        TXTBrId.Text = StrRtnKeyFldVals(3).ToString()
                    Case 4
                        TXTTaskId.Text = StrRtnKeyFldVals(4).ToString()
                    Case 5
                        ' FindByValue returns Nothing when no list item has this value. In that
                        ' case the combo keeps whatever selection it already had.
                        Dim ItmExecTime As ListItem = CBOExecTime.Items.FindByValue(StrRtnKeyFldVals(5).ToString())
                        If ItmExecTime IsNot Nothing Then
                            ' The old selection is cleared first so that only the matching item
                            ' ends up selected.
                            CBOExecTime.ClearSelection()
                            ItmExecTime.Selected = True
                        End If
                End Select
            Next
            ' The action code needs at least three elements, meaning two separators. The binding
            ' loop above needs at least four elements before it sets anything.
            If StrRtnKeyFldVals.Length > 2 Then
                Select Case StrRtnKeyFldVals(2)
                    ' "C" is kept as C in ToolTxt, but the toolbar is switched with "M", so the
                    ' two values differ only in this case.
                    Case "C"
                        ToolTxt.Value = StrRtnKeyFldVals(2)
                        FnToolbarActions("M", True)
                    ' An empty action code is treated as "Z" both in ToolTxt and for the toolbar.
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    ' Any other code is passed through unchanged to both ToolTxt and
                    ' FnToolbarActions.
                    Case Else
                        ToolTxt.Value = StrRtnKeyFldVals(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than two separators in the string, ToolTxt becomes Z but FnToolbarActions is not
                ' called.
                ToolTxt.Value = "Z"
            End If
        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so the Try blocks
            ' in this class add no handling of their own.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores a one-letter action in Session("ParentPgAction"), taken from the first character of
    ''' the operation tag. The ViewState copy OprtnTagTemp wins over the dataset column evOprtnTag,
    ''' and a leading "G" is stored as "N". FnRetSessionVar reads the value back later.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            ' This is a late-bound comparison with Nothing, so a ViewState value holding an empty
            ' string also takes the Else branch and falls back to evOprtnTag.
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                ' For example, a tag of "GX" stores "N", while "MX" stores "M".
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
    ''' Reverses FnAsgnSessionVar. It puts the saved action letter back into ToolTxt and into
    ''' evOprtnTag, then copies the current controls into dsFlds.
    ''' </summary>
    Public Function FnRetSessionVar()

        Try
            ToolTxt.Value = CStr(Session("ParentPgAction"))
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False) ' Resetting value to Original Tag  
            ' The tag is reset before this call, so the refreshed dataset and evOprtnTag agree
            ' when the next request is built.
            Call FnAssignToDataset() ' Assigning Current FormData to Dataset
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Save pipeline. It copies the controls into dsFlds and stamps evDateTime. Then it serializes
    ''' the dataset through objXmlMsg and sends it to objOMan.FnSetToDB with blnAllowOverride.
    ''' Element 1 of the reply is parsed back into dsFlds, element 0 is returned, and the predefined
    ''' tasks run last.
    ''' </summary>
    Public Function FnSaveValues()
        ' This function is used for placing all save actions
        Try

            Call FnAssignToDataset() 'Assign page info to dataset

            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Call Set Method and fetches return string into a string array
            Dim strRtnSaveVals() As String
            ' FnSetToDB returns a string array. Both element 0 and element 1 are read below, so
            ' the reply must have at least two elements.
            strRtnSaveVals = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply XML is loaded into the same ColnEntVar and dsFlds that were sent, so after
            ' this line the dataset holds the returned values, not the page's values.
            Call objXmlMsg.FuncGetXMLString(strRtnSaveVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRtnSaveVals(0)
            ' The tasks run only after the reply has been loaded into dsFlds, and with False as
            ' the argument.
            Call FnExecuteTask(False) ' Executing predefined tasks
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Fetch pipeline. It follows the same steps as FnSaveValues, but the request goes to
    ''' objOMan.FnFetchFrmDB and no override flag is passed.
    ''' </summary>
    Public Function FnRetValues() As String
        ' This function is used for placing groups of actions that are taken when fetch takes place

        Dim strRtnFetchVals() As String
        Try
            Call FnAssignToDataset()
            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' The request carries every dataset table, so the key controls must hold the record's
            ' key values before this call.
            strRtnFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            Call objXmlMsg.FuncGetXMLString(strRtnFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnRetValues = strRtnFetchVals(0)
            Call FnExecuteTask(False) ' Executing predefined tasks

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same steps and same FnFetchFrmDB call as FnRetValues; only what dsFlds and its columns hold
    ''' at call time changes the request.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        ' This function is used for placing all Unauthorised fetch actions used when enquire unauthorised link is clicked
        Dim strRtnFetchVals() As String
        Try
            Call FnAssignToDataset()
            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strRtnFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            Call objXmlMsg.FuncGetXMLString(strRtnFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetUnauthorised = strRtnFetchVals(0)
            Call FnExecuteTask(False) ' Executing predefined tasks

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues line for line, so any change to the fetch sequence must be
    ''' repeated here.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        ' This function is used for placing groups of actions that are taken when hstry link is clicked
        Dim strRtnFetchVals() As String
        Try
            Call FnAssignToDataset()
            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strRtnFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            Call objXmlMsg.FuncGetXMLString(strRtnFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetHistoryValues = strRtnFetchVals(0)
            Call FnExecuteTask(False) ' Executing predefined tasks

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Another copy of the fetch sequence; element 0 of the reply is returned as the function
    ''' result.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        ' This function is used for placing groups of actions that are taken when draft link is clicked
        Dim strRtnFetchVals() As String
        Try
            Call FnAssignToDataset()
            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strRtnFetchVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            Call objXmlMsg.FuncGetXMLString(strRtnFetchVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetDraftValues = strRtnFetchVals(0)
            Call FnExecuteTask(False) ' Executing predefined tasks

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Delete pipeline. It builds the request the same way but sends it to objOMan.FnDeleteFrmDB,
    ''' then reloads element 1 of the reply into dsFlds and returns element 0.
    ''' </summary>
    Public Function FnDeleteValues() As String
        ' This function is used for placing groups of actions that are taken when delete takes place

        Dim strRtnDeleteVals() As String
        Try
            Call FnAssignToDataset()

            'Adding Date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strRtnDeleteVals = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            Call objXmlMsg.FuncGetXMLString(strRtnDeleteVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnDeleteValues = strRtnDeleteVals(0)
            Call FnExecuteTask(False) ' Executing predefined tasks

        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL that has five tables, each holding one row.
    ''' Must run before FnAssignToDataset or FnRetriveFromDs, since both index these tables by name.
    ''' </summary>
    Public Function FnInitDataset()
        ' Builds the dataset structure that carries the page values

        Try
            Dim dsNewRow As DataRow
            Dim dsNewCol As DataColumnCollection
            '
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            '
            '
            dsFlds.Tables.Add("FAS_tTaskPrmLink")
            ' The row is added before the columns exist. Columns added to a table that already has
            ' rows leave that row's cells as DBNull until they are assigned.
            dsNewRow = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
            dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(dsNewRow)
            dsNewCol = dsFlds.Tables("FAS_tTaskPrmLink").Columns
            With dsNewCol
                .Add("DBrId", System.Type.GetType("System.String"))
                .Add("BrId", System.Type.GetType("System.String"))
                .Add("DTaskId", System.Type.GetType("System.String"))
                .Add("TaskId", System.Type.GetType("System.String"))
                .Add("ExecTime", System.Type.GetType("System.String"))
                .Add("PrmId", System.Type.GetType("System.String"))
                .Add("Prmvalue", System.Type.GetType("System.String"))
                .Add("TskBrLnk_FK", System.Type.GetType("System.String"))
            End With
            '
            '
            dsFlds.Tables.Add("TBLCONTROL")
            dsNewRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(dsNewRow)
            dsNewCol = dsFlds.Tables("TBLCONTROL").Columns
            With dsNewCol
                .Add("PrmDet_GrdXml", System.Type.GetType("System.String"))
                .Add("PrmDet_TotXml", System.Type.GetType("System.String"))
                .Add("PrmDet_DelRows", System.Type.GetType("System.String"))
                ' This is the only non-string column. FnRetriveFromDs reads it back with the
                ' "Int32" type name.
                .Add("PrmDet_GridRecCnt", System.Type.GetType("System.Int32"))
                .Add("OprBrID", System.Type.GetType("System.String"))
            End With

            '
            dsFlds.Tables.Add("FAS_tTaskPrmEntity")
            dsNewRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
            dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(dsNewRow)
            dsNewCol = dsFlds.Tables("FAS_tTaskPrmEntity").Columns
            With dsNewCol
                .Add("PrmName", System.Type.GetType("System.String"))
                .Add("OptionalPrm", System.Type.GetType("System.String"))
                .Add("OutputPrm", System.Type.GetType("System.String"))
            End With
            '
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dsNewRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsNewRow)
            dsNewCol = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dsNewCol

                ' Holds a single value, taken from the hidden field HDN_HDU_PK_ID.
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))

            End With
            '
            dsFlds.Tables.Add("TBLOMTASK")
            dsNewRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(dsNewRow)
            dsNewCol = dsFlds.Tables("TBLOMTASK").Columns
            With dsNewCol
                ' FnAssignToDataset clears this table through ProcClearOMTaskDS, and
                ' FnRetriveFromDs hands it to FnGetOMTaskGroup; no control on this page writes
                ' into it directly.
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the page controls into row 0 of each dsFlds table. This is the step every save, fetch
    ''' and delete runs first. dsFlds and its named tables must already exist.
    ''' </summary>
    Public Function FnAssignToDataset()
        ' This function is used for assigning all page level information to dataset variable to pass as parameter
        Try
            Dim strTblNewRow As Data.DataRow

            ' Each table gets a row back if it has been emptied, because Rows(0) on an empty table
            ' would throw.
            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)
                .Item("DBrId") = DTXTBrId.Text
                .Item("BrId") = TXTBrId.Text
                .Item("DTaskId") = DTXTTaskId.Text
                .Item("TaskId") = TXTTaskId.Text
                ' SelectedItem must not be Nothing here, so CBOExecTime needs a selected item
                ' before this method runs.
                .Item("ExecTime") = CBOExecTime.SelectedItem.Value
                .Item("PrmId") = VLBPrmId.Text
                .Item("Prmvalue") = VLBPrmvalue.Text
                .Item("TskBrLnk_FK") = HDNTskBrLnk_FK.Value

            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The grid's own state goes into TBLCONTROL: its XML, totals XML, deleted rows and
                ' record count.
                .Item("PrmDet_GrdXml") = GRDPrmDet.GetGridXml
                .Item("PrmDet_TotXml") = GRDPrmDet.GetTotXml
                .Item("PrmDet_DelRows") = GRDPrmDet.GetDelRows
                .Item("PrmDet_GridRecCnt") = GRDPrmDet.GetRecCnt
                .Item("OprBrID") = HDNOprBrID.Value
            End With

            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
                .Item("PrmName") = VLBPrmName.Text
                .Item("OptionalPrm") = VLBOptionalPrm.Text
                .Item("OutputPrm") = VLBOutputPrm.Text
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            End With

            ' TBLOMTASK only gets an empty row here; its columns are not taken from any control.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(strTblNewRow)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The reverse of FnAssignToDataset. It binds row 0 of each table back to the controls, fills
    ''' the status labels, and passes the dataset to FnGetOMTaskGroup.
    ''' </summary>
    Public Function FnRetriveFromDs()
        ' This function is used for retrieving values from dataset and bind it to page
        Try
            ' The record status labels come from columns read through FnRtnColValue, not from the
            ' dsFlds tables.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim strTblNewRow As Data.DataRow

            If dsFlds.Tables("FAS_tTaskPrmLink").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("FAS_tTaskPrmLink").NewRow
                dsFlds.Tables("FAS_tTaskPrmLink").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("FAS_tTaskPrmLink").Rows(0)
                ' Every cell is read through FnChkDBNull with its column's type name, since cells
                ' the reply did not fill stay DBNull.
                DTXTBrId.Text = FnChkDBNull(.Item("DBrId"), "String")
                TXTBrId.Text = FnChkDBNull(.Item("BrId"), "String")
                DTXTTaskId.Text = FnChkDBNull(.Item("DTaskId"), "String")
                TXTTaskId.Text = FnChkDBNull(.Item("TaskId"), "String")
                CBOExecTime.ClearSelection()
                ' FindByValue returns Nothing when ExecTime matches no list item, and setting
                ' Selected on it would throw. The stored value must therefore be one of the
                ' combo's values.
                CBOExecTime.Items.FindByValue(FnChkDBNull(.Item("ExecTime"), "String")).Selected = True
                VLBPrmId.Text = FnChkDBNull(.Item("PrmId"), "String")
                VLBPrmvalue.Text = FnChkDBNull(.Item("Prmvalue"), "String")
                HDNTskBrLnk_FK.Value = FnChkDBNull(.Item("TskBrLnk_FK"), "String")

            End With

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)

                GRDPrmDet.GetGridXml = FnChkDBNull(.Item("PrmDet_GrdXml"), "String")
                GRDPrmDet.GetTotXml = FnChkDBNull(.Item("PrmDet_TotXml"), "String")
                GRDPrmDet.GetDelRows = FnChkDBNull(.Item("PrmDet_DelRows"), "String")
                ' The grid is restored from the same four TBLCONTROL columns that
                ' FnAssignToDataset wrote from it.
                GRDPrmDet.GetRecCnt = FnChkDBNull(.Item("PrmDet_GridRecCnt"), "Int32")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With

            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
                VLBPrmName.Text = FnChkDBNull(.Item("PrmName"), "String")
                VLBOptionalPrm.Text = FnChkDBNull(.Item("OptionalPrm"), "String")
                VLBOutputPrm.Text = FnChkDBNull(.Item("OutputPrm"), "String")
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(strTblNewRow)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            End With


            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                strTblNewRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(strTblNewRow)
            End If

            ' This runs after all controls are bound, with the whole dataset as its argument.
            FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no statements, so calling it has no effect on this page. The same holds for the other
    ''' parent-form methods with empty Try blocks below.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears the grid and the detail fields, including both hidden ids. The key fields are cleared
    ''' separately by FnClearKeyCtls, and HDNOprBrID is kept.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            GRDPrmDet.ClearGrid()
            VLBPrmId.Text = ""
            VLBPrmName.Text = ""
            VLBPrmvalue.Text = ""
            VLBOptionalPrm.Text = ""
            VLBOutputPrm.Text = ""
            HDNTskBrLnk_FK.Value = ""
            HDN_HDU_PK_ID.Value = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Clears both the visible key text boxes and their DTXT counterparts, and removes the ExecTime
    ''' selection.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            DTXTBrId.Text = ""
            TXTBrId.Text = ""
            DTXTTaskId.Text = ""
            TXTTaskId.Text = ""
            CBOExecTime.ClearSelection()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches do the same thing: focus moves to VLBPrmId only when it is enabled, whether or
    ''' not the page is a child page.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
                If VLBPrmId.Enabled Then SetFocus("VLBPrmId")
            Else
                If VLBPrmId.Enabled Then SetFocus("VLBPrmId")
            End If
        Catch
            Throw
        End Try
    End Function


    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables the grid and the detail fields. Key fields are handled by
    ''' FnEnableKeyCtls, and the lookup buttons by FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDPrmDet.Enabled = Enabled
            VLBPrmId.Enabled = Enabled
            VLBPrmName.Enabled = Enabled
            VLBPrmvalue.Enabled = Enabled
            VLBOptionalPrm.Enabled = Enabled
            VLBOutputPrm.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Toggles only the three key inputs. Their DTXT counterparts are not changed here.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBrId.Enabled = Enabled
            TXTTaskId.Enabled = Enabled
            CBOExecTime.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The lookup buttons get both the Disabled property and a matching CSS class: "find" when
    ''' enabled and "finddisabled" when disabled.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrId.Disabled = Not (Enabled) ' Turn off 
            TTFTXTTaskId.Disabled = Not (Enabled) ' Turn off 
            ' The old class attribute is removed before the new one is added, so each button ends
            ' up with exactly one class value.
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

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When SetXml is True, copies the named column of row 0 of TableName into the hidden field
    ''' Hdnxml. For example, ("PrmDet_GrdXml", "TBLCONTROL", True) puts the grid XML there. When
    ''' SetXml is False, nothing happens.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        ' To Overcome the Size Problem of textbox the values must be collected and assigned to a variable
        Try
            If SetXml = True Then
                ' TableName must name a table in dsFlds that has at least one row, and CtlName
                ' must be one of that table's columns.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
