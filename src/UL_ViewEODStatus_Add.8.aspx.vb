' Packs page state into the dsFlds DataSet of three single-row tables, passes it through
' objXmlMsg.FuncSetXMLString to an objOMan call (fetch, delete, save, UI event or page init), then
' hands the reply's second element back to FuncGetXMLString along with the same dsFlds.
' FnInitDataset must build dsFlds before any other member indexes its tables. FnAssignToDataset
' copies the hidden key into dsFlds before a call, and FnRetriveFromDs copies values from it back
' to the labels and hidden field. Each server-calling function stamps evDateTime first and ends
' with FnExecuteTask, which turns the returned evTaskName list into client script.
#Region " Imports..."

Imports WELNONOFRW.FRW.TTXMLMessage
Imports OM_FAS
Imports DAL_FAS
Imports WELNONO.FAS

#End Region


Namespace WELNONO
Partial Public Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page


#Region " Deceleration... "

#End Region



    ''' <summary>
    ''' Runs the shared request cycle: sync dsFlds from the page, stamp the time, send the XML
    ''' message through FnFetchFrmDB, pass the reply back with dsFlds, then run any task names. The
    ''' return value is element 0 of the reply.
    ''' </summary>
    Function FnRetValues() As String
        Try
            FnAssignToDataset()
            ' Reading Now once keeps the date part and the time part from the same instant.
            Dim dtNow As DateTime = Now
            ' The stamp is the formatted date, two spaces, then TimeSpan text. For example,
            ' 14:05:09.5 gives "…  14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(dtNow.Date, Global_asax.DateFormat) & "  " & dtNow.TimeOfDay.ToString, False)
            ' Declares elements 0 and 1, but the assignment below replaces the array with the one
            ' objOMan returns. That array must have at least two elements or index 1 throws.
            Dim StrRetVal(1) As String
            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' Assigned before FnExecuteTask, so the result is the reply value even if task
            ' handling later throws and the exception is rethrown.
            FnRetValues = StrRetVal(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same cycle as FnRetValues, also through FnFetchFrmDB. Only the function name differs.
    ''' </summary>
    Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String

            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetUnauthorised = StrRetVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch cycle as FnRetValues. Nothing here selects history rows, so any difference must
    ''' come from the message contents.
    ''' </summary>
    Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String

            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetHistoryValues = StrRetVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch cycle as FnRetValues, through FnFetchFrmDB.
    ''' </summary>
    Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String

            StrRetVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))

            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnGetDraftValues = StrRetVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same cycle as FnRetValues, except the message goes to FnDeleteFrmDB.
    ''' </summary>
    Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String
            StrRetVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrRetVal(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the "DETAIL" DataSet schema. Each table gets its single row before its columns, and
    ''' columns added later hold DBNull in that existing row until something writes them. Every
    ''' other member indexes these exact table and column names.
    ''' </summary>
    Function FnInitDataset()
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            Dim dtCol As DataColumnCollection
            Dim drpgCtl As DataRow

            dsFlds.Tables.Add("TBLCONTROL")
            drpgCtl = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drpgCtl)
            dtCol = dsFlds.Tables("TBLCONTROL").Columns

            With dtCol
                .Add("EODDet_GrdXml", Type.GetType("System.String"))
                .Add("EODDet_TotXml", Type.GetType("System.String"))
                .Add("EODDet_DelRows", Type.GetType("System.String"))
                ' The only non-string column. FnClearDataset resets it to 0 rather than "".
                .Add("EODDet_GridRecCnt", Type.GetType("System.Int32"))

            End With

            ' Holds the record key, copied to and from HDN_HDU_PK_ID by FnAssignToDataset and
            ' FnRetriveFromDs.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drpgCtl = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drpgCtl)
            dtCol = dsFlds.Tables("TBLCONTROLDEF").Columns

            With dtCol
                .Add("HDU_PK_ID", Type.GetType("System.String"))


            End With

            ' Per-control attribute columns. The table is handed to ProcClearOMTaskDS before
            ' requests and to FnGetOMTaskGroup after retrieval.
            dsFlds.Tables.Add("TBLOMTASK")
            drpgCtl = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drpgCtl)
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


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Guarantees row 0 exists in each table, so the Rows(0) lookups here and in later calls never
    ''' run past an empty collection. It copies only the hidden key into the DataSet, then passes
    ''' dsFlds to ProcClearOMTaskDS.
    ''' </summary>
    Function FnAssignToDataset()
        Try

            Dim dRowCtl As DataRow
            Dim drCtlDef As DataRow
            Dim drOmTask As DataRow


            ' A row count is never negative, so this test is true only for an empty table.
            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                dRowCtl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRowCtl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)

            End With

            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                drCtlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtlDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value

            End With

            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                drOmTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOmTask)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverse of FnAssignToDataset: fills the status labels from FnRtnColValue, restores the
    ''' hidden key from row 0 and passes dsFlds to FnGetOMTaskGroup. The empty-table guards protect
    ''' the Rows(0) lookups.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim drpgCtl As DataRow
            Dim drCtlDef As DataRow
            Dim drOmTask As DataRow

            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                drpgCtl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drpgCtl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)

            End With

            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                drCtlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtlDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' FnChkDBNull is given the cell with "String", since a column never written still
                ' holds DBNull.
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
            End With

            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                drOmTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOmTask)
            End If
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
    ''' Blanking the key here means the next FnAssignToDataset writes "" into HDU_PK_ID.
    ''' </summary>
    Function FnClearCtls()
        Try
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

    Function FnClearKeyCtls()
        Try


        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Called by FnShowNonKeyFlds only when fields are being shown.
    ''' </summary>
    Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
            Else
            End If

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' FnShowNonKeyFlds calls this with False on a child page whatever it is asked to show.
    ''' </summary>
    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function

    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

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


    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try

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
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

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
    ''' Acts only when SetXml is True, copying row 0's CtlName cell of TableName into Hdnxml. For
    ''' example, ("EODDet_GrdXml", "TBLCONTROL", True) copies the grid XML. A DBNull cell cannot
    ''' convert to the string property and throws.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try

            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the control cells to "" and 0 instead of leaving DBNull, so later reads see empty
    ''' values. It recreates a missing row 0 first, as FnAssignToDataset does.
    ''' </summary>
    Function FnClearDataset()
        Try
            Dim dRowCtl As DataRow
            Dim drCtlDef As DataRow
            Dim drOmTask As DataRow

            If (dsFlds.Tables("TBLCONTROL").Rows.Count <= 0) Then
                dRowCtl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRowCtl)
            End If

            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Assigning "" rather than DBNull lets FnGetOrSetAddDet read these cells without a
                ' conversion failure.
                .Item("EODDet_GrdXml") = ""
                .Item("EODDet_TotXml") = ""
                .Item("EODDet_DelRows") = ""
                .Item("EODDet_GridRecCnt") = 0
            End With

            If (dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0) Then
                drCtlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtlDef)
            End If

            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
            End With

            If (dsFlds.Tables("TBLOMTASK").Rows.Count <= 0) Then
                drOmTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOmTask)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' On a child page the parent form controls are always disabled. Otherwise they follow
    ''' ShwNonKeyflds, as the page's own controls do.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)


            ' Focus moves only when fields are shown, never when they are hidden.
            If ShwNonKeyflds = True Then
                FnFocusToFirstCtl()
            End If

        Catch
            Throw
        End Try
    End Function
    Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then

            Else
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Same cycle as FnRetValues, but the message goes to FnSetToDB together with blnAllowOverride.
    ''' </summary>
    Function FnExecuteValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String
            StrRetVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrRetVal(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same cycle, passing the triggering control name and event name alongside the message to
    ''' FnCallFrmUIEvent.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String
            StrRetVal = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrRetVal(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike its siblings, this skips FnAssignToDataset, so the message carries whatever dsFlds
    ''' already holds. After FnInitDataset alone, that is DBNull cells.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetVal(1) As String
            StrRetVal = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRetVal(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Splits a "|" list. With a function name, it returns one JavaScript call per item, for
    ''' example "A|B" with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With
    ''' "", it calls FnExeCuteServerTasks per item and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim ArrStr() As String
            ' Splitting an empty string yields one empty item, but FnExecuteTask only calls this
            ' with a non-empty value.
            ArrStr = Split(Value, "|")
            Dim intCount As Integer, intCnt As Integer
            Dim ArrGrp As String

            Dim StrArr As String
            intCount = ArrStr.Length - 1

            For intCnt = 0 To intCount
                StrArr = ArrStr(intCnt)
                If FnName <> "" Then
                    ' ArrGrp starts as Nothing, which concatenation treats as "".
                    ArrGrp = ArrGrp & FnName & "('" & StrArr & "');"
                Else
                    FnExeCuteServerTasks(StrArr)
                End If
            Next
            Return ArrGrp
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Keeps evTaskName in ViewState, and when it is non-empty registers a startup script calling
    ''' FnExecuteTasks once per task. It then makes a server-side pass over the same names and calls
    ''' AsgnEntColintoStorage.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim SctCtl As String
            ' A Nothing value compares equal to "" here, so no script is emitted and no storage
            ' call happens.
            If ViewState("ScrTaskName") <> "" Then
                SctCtl = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' Page.RegisterStartupScript ignores a key already registered in the request,
                    ' so a second call with the same IsFromPB value adds nothing.
                    RegisterStartupScript("ExecuteTask", SctCtl)
                Else
                    RegisterStartupScript("DefaultExecuteTask", SctCtl)
                End If
                ' Runs after the script is registered. Task names are processed server-side in
                ' list order.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns fixed XML mapping two page control names to captions, one Table element per control.
    ''' </summary>
    Function FnXMLforCaption() As String
        Try
            Dim StrXML As String
            StrXML = "<DETAIL>" & _
              "  <Table>" & _
              "    <PageCtlName>EODDet</PageCtlName>" & _
              "    <PageCtlCaption>EODDet</PageCtlCaption>" & _
              "  </Table>" & _
              "  <Table>" & _
              "    <PageCtlName>PGCaption</PageCtlName>" & _
              "    <PageCtlCaption>Viewing EOD Status</PageCtlCaption>" & _
              "  </Table>" & _
              "</DETAIL>"

            Return StrXML
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnSplitTaskGrp calls this once per task name when no script function name is given.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

    End Function

End Class

End Namespace
