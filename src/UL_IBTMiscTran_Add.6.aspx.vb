' Keeps a page dataset, dsFlds, in step with a server-side manager object, objOMan, and drives the
' page from the tasks it sends back. FnClearDataset blanks the control, header, detail and default
' tables. The execute, print, UI-event and init functions each stamp a time, serialize dsFlds with
' ColnEntVar to XML and send it to objOMan. Each then loads the returned XML back into dsFlds,
' returns the first result string and calls FnExecuteTask. FnExecuteTask reads the evTaskName
' column, splits it on "|", and emits a client script call for each task before sending each name
' to the server-side task switch. FnShowNonKeyFlds switches between editing the key field
' (TXTIBTNo) and editing the other fields.
Namespace WELNONO
Partial Public Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page

#Region "Base Page Methods"
    ''' <summary>
    ''' Makes sure each of the five tables has a row 0 and resets the first four in place. Row 0 is
    ''' the only row touched, so any later rows stay as they are. Count and amount columns go to 0
    ''' and all other columns go to an empty string.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim dRow As DataRow
            Dim dRowIBTMiscTxnHdr As DataRow
            Dim dRowIBTMiscTxnDet As DataRow
            Dim dRowDef As DataRow
            Dim dRowOMTaskList As DataRow
            ' Rows(0) throws on an empty row collection, so a blank row is added first. The same
            ' guard comes before each table below.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = "" 'Transaction GRID
                .Item("TranDet_TotXml") = "" 'Transaction Total ( Debit - Credit) Amount
                .Item("TranDet_DelRows") = "" 'Deleted Rows from Transaction GRID
                ' Numeric columns are set to 0 rather than "" so that totals read from them start
                ' from zero.
                .Item("TranDet_GridRecCnt") = 0 ' for storing Transaction GRID record count
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("BOID") = ""
                .Item("OprBrID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dRowIBTMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dRowIBTMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dRowIBTMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dRowIBTMiscTxnDet)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                .Item("TxnType") = ""
                .Item("TxnCyID") = ""
                .Item("ValueDt") = ""
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DPrdID") = ""
                .Item("PrdID") = ""
                .Item("DGlHeadID") = ""
                .Item("GlHeadID") = ""
                .Item("DAcctID") = ""
                .Item("AcctID") = ""
                .Item("Narration") = ""
                .Item("TxnInsGrpSlNo") = ""
                .Item("TxnIDHdr") = ""
                .Item("OptnType") = ""
                .Item("OptnTypeID") = ""
                .Item("OptnID") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                dRowDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRowDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' The task row is only created here and not blanked. Its reset is left to
            ' ProcClearOMTaskDS, which gets the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dRowOMTaskList = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dRowOMTaskList)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' A bare Throw passes the original exception and stack trace to the caller. Every
            ' method in this class uses the same pattern.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' On a child page, every parent-frame control group is disabled whatever the flag says.
    ''' Otherwise the parent groups follow the same split as this page. On this page, True enables
    ''' the non-key and sub groups, disables the key and sub-key groups, and puts focus on the first
    ''' non-key control. False does the reverse and sends focus to TXTIBTNo. Passing IsSetFocus =
    ''' False leaves focus where it is.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage = True Then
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
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' In either page mode, focus goes to TXTIBTNo only when that box is enabled. SetFocus on a
    ''' disabled control is therefore never requested.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTIBTNo.Enabled = True Then
                    SetFocus("TXTIBTNo")
                End If
            Else
                If TXTIBTNo.Enabled = True Then
                    SetFocus("TXTIBTNo")
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The order of steps matters. FnAssignToDataset runs before serialization so that the XML sent
    ''' to FnSetToDB reflects the current page. StrResult must hold at least two strings: index 0 is
    ''' returned to the caller and index 1 is the XML parsed back into dsFlds. FnExecuteTask runs
    ''' last because it reads evTaskName from the reloaded dataset.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then TimeSpan
            ' text. For example, a time of 14:05:09.5 gives the date followed by "
            ' 14:05:09.5000000".
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString)), False)
            Dim StrResult() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This follows the same path as FnExecuteValues, including the same FnSetToDB call. The only
    ''' difference is which method name the caller uses.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString)), False)
            Dim StrResult() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The control name and event name go to FnCallFrmUIEvent with the dataset, so the server side
    ''' can tell which control event to handle. The returned XML updates dsFlds the same way the
    ''' other calls do.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString)), False)
            Dim StrResult() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' FnAssignToDataset is not called here. The dataset is sent as it currently stands, for
    ''' example as blanked by FnClearDataset, together with the fresh evDateTime stamp.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", (Format(Now.Date, Global_asax.DateFormat) & "  " & (Now.TimeOfDay.ToString)), False)
            Dim StrResult() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrResult(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The method works in two modes. With a function name, it builds a string of JavaScript calls.
    ''' For example, "CreditTxn|HideKeyFlds" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With an empty name, it instead
    ''' passes each task to FnExeCuteServerTasks, and StrTasks is never assigned, so the return
    ''' value is Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrTasks As String
            Dim TaskArray() As String = Split(Value, "|")
            Dim k As Integer
            ' Len holds the last index of the array, so the loop visits every element once. A
            ' value with no "|" gives a one-element array and one task.
            Dim Len As Integer = TaskArray.Length - 1
            For k = 0 To Len
                If FnName <> "" Then
                    ' StrTasks starts as Nothing. The & operator treats Nothing as an empty
                    ' string, so the first task is appended with no prefix.
                    StrTasks = StrTasks & FnName & "('" & TaskArray(k) & "');"
                Else
                    FnExeCuteServerTasks(TaskArray(k))
                End If
            Next
            Return StrTasks
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The task list goes into ViewState so it survives postback. A missing or empty evTaskName
    ''' does nothing. Otherwise the same list is split twice: once to build client script calls and
    ''' once to run the server-side switch. AsgnEntColintoStorage runs only after both passes.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim ScrScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Convert.ToString(ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript emits only one script per key per request. The separate
                ' key used when IsFromPB is True lets a postback call and a normal call in the
                ' same request both emit their scripts.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", ScrScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScrScript)
                End If
                FnSplitTaskGrp(Convert.ToString(ViewState("ScrTaskName")), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list that maps each page control name to its display caption. The list
    ''' is sorted by PageCtlName. An empty &lt;PageCtlCaption /&gt; means that control has no
    ''' caption text. The PGCaption entry carries the page title. To add a control, add one more
    ''' Table element with both child tags.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>" & _
                                "  <Table>" & _
                                "    <PageCtlName>AcctID</PageCtlName>" & _
                                "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>BOID</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>BrID</PageCtlName>" & _
                               "    <PageCtlCaption>Branch ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>BusnDt</PageCtlName>" & _
                               "    <PageCtlCaption>Business Date</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>CrAmt</PageCtlName>" & _
                               "    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>DrAmt</PageCtlName>" & _
                               "    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>FASTxnID</PageCtlName>" & _
                               "    <PageCtlCaption>Transaction ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>GlHeadID</PageCtlName>" & _
                               "    <PageCtlCaption>GL Head ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>IBTNo</PageCtlName>" & _
                               "    <PageCtlCaption>IBT Number</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>InsGrpID</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>Narration</PageCtlName>" & _
                               "    <PageCtlCaption>Narration</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>OprBrID</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>OptnID</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>OptnType</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>OptnTypeID</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>PGCaption</PageCtlName>" & _
                               "    <PageCtlCaption>IBT Miscellaneous Business Operation</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>PrdID</PageCtlName>" & _
                               "    <PageCtlCaption>Product ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>TranDet</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>TxnCyID</PageCtlName>" & _
                               "    <PageCtlCaption>Currency ID</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>TxnIDHdr</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>TxnInsGrpSlNo</PageCtlName>" & _
                               "    <PageCtlCaption />" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>TxnType</PageCtlName>" & _
                               "    <PageCtlCaption>Transaction Type</PageCtlCaption>" & _
                               "  </Table>" & _
                               "  <Table>" & _
                               "    <PageCtlName>ValueDt</PageCtlName>" & _
                               "    <PageCtlCaption>Value Date</PageCtlCaption>" & _
                               "  </Table>" & _
                               "</DETAIL>"
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp. Names outside the three listed cases
    ''' match no branch and nothing happens for them. The method returns no value.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            Select Case TaskName
                Case "CreditTxn"
                Case "DebitTxn"
                Case "HideKeyFlds"
            End Select
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
