' Holds the page logic for a miscellaneous transaction form: it resets the shared dataset dsFlds,
' switches which controls accept input, and sends dsFlds to objOMan and back for execute, print,
' UI-event and page-init calls. Each of those four calls stamps the current date-time into
' "evDateTime" and serializes dsFlds through objXmlMsg before passing it to objOMan. Element 1 of
' the returned array is parsed back into dsFlds, element 0 is the function result, and
' FnExecuteTask then runs. FnExecuteTask reads "evTaskName" from the returned data, emits a
' browser script that calls FnExecuteTasks once per pipe-separated task name, and passes each name
' to FnExeCuteServerTasks.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports WELNONO.Global_asax
Imports System.Web

#Region "  Page Class Declaration "
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page


#Region " Page Level Variable Declarations "
#End Region '    ' end of Page Level Variable Declaration

#Region " Dataset Creation and Functions to handle Dataset"

    ''' <summary>
    ''' Resets the working data to blanks. Each table is given a row 0 if it has none, and then that
    ''' row's listed fields are set to "" or 0. Only row 0 is touched, so any further rows in a
    ''' table keep their values.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim dRowCtrl As DataRow
            Dim drINT_tMiscTxnHdr As DataRow
            Dim drINT_tMiscTxnDet As DataRow
            Dim drINT_TblCtrlDef As DataRow
            Dim drOMTask As DataRow

            ' Rows(0) below would throw on an empty table, so a blank row is added first; this is
            ' what lets other code index Rows(0) safely after a clear.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dRowCtrl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dRowCtrl)
            End If
            ' The record count and the two amount columns get 0, while the other control fields
            ' get empty strings.
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drINT_tMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""

            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drINT_tMiscTxnDet)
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
                drINT_TblCtrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drINT_TblCtrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""

            End With

            ' TBLOMTASK only gets its row here; clearing its contents is left to
            ' ProcClearOMTaskDS, which receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If

            ProcClearOMTaskDS(dsFlds)

        Catch
            ' The Catch only rethrows and the Finally is empty, so any exception reaches the
            ' caller unchanged; the same pattern recurs in every method below.
            Throw
        Finally
        End Try
    End Function


#End Region '   ' end of Region " Dataset Creation and Functions to handle Dataset"

#Region " Enabling or Disabling the UI Fields "

    ''' <summary>
    ''' Switches the form between key-entry and detail-entry modes: key controls always get the
    ''' opposite state from non-key controls. On a child page all four parent-form groups are
    ''' disabled regardless of ShwNonKeyflds. Unless IsSetFocus is False, focus goes to the first
    ''' non-key control when non-key fields are shown, or to the first key control otherwise.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)

            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Both branches behave the same: focus moves to TXTFASTxnID only while it is enabled, so a
    ''' disabled key box is never focused and focus is otherwise left where it was.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If
            Else
                If TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If
            End If

        Catch
            Throw
        Finally
        End Try
    End Function

#End Region '   ' end of Region "Enabling or Disabling the UI Fields"

#Region " Functions to handle Oprational Method Interface "

    ''' <summary>
    ''' Copies the control values into dsFlds, serializes the dataset and hands it to
    ''' objOMan.FnSetToDB together with blnAllowOverride. The returned XML in element 1 replaces the
    ''' contents of dsFlds, and element 0 becomes the result.
    ''' </summary>
    Public Function FnExecuteValues()

        Dim objAryMsg() As String
        Try
            FnAssignToDataset()
            ' The stamp is the date in DateFormat, two spaces, and then TimeOfDay.ToString. The
            ' time part looks like "14:05:09.1234567", because TimeSpan text includes fractional
            ' seconds when they are non-zero.
            FnChangeColValues("evDateTime", Format(Now.Date, DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objAryMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' This must run before FnExecuteTask, because that method reads evTaskName from the
            ' dataset as returned by the server.
            objXmlMsg.FuncGetXMLString(objAryMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' Element 0 is returned as is; the code does not check it for success or failure.
            FnExecuteValues = objAryMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Takes the same steps as FnExecuteValues and calls the same FnSetToDB; only the method name
    ''' differs.
    ''' </summary>
    Public Function FnPrintValues()

        Dim objAryMsg() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objAryMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(objAryMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = objAryMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Follows the same round trip but goes through FnCallFrmUIEvent and also passes the control
    ''' and event names. The server-side handling can therefore depend on which control raised which
    ''' event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String

        Dim objAryMsg() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objAryMsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(objAryMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = objAryMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other three round trips, this one does not call FnAssignToDataset first, so
    ''' dsFlds is sent as it currently stands rather than refreshed from the controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String

        Dim objAryMsg() As String
        Try

            FnChangeColValues("evDateTime", Format(Now.Date, DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objAryMsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(objAryMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = objAryMsg(0)
            Call FnExecuteTask()
        Catch
            Throw
        Finally
        End Try
    End Function

#End Region    '   ' end of Region " Functions to handle Oprational Method Interface "

#Region " Task(s) Rport Manipulations "

    ''' <summary>
    ''' Splits Value on "|". With a function name it builds one JavaScript call per task: Value
    ''' "CreditTxn|HideKeyFlds" with FnName "FnExecuteTasks" yields
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With an empty FnName, each
    ''' name goes to FnExeCuteServerTasks instead, and the returned string stays empty. Task names
    ''' are placed between the quotes exactly as received.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim StrScript As String
        Try
            Dim arrTaskName() As String
            Dim intCnt, intUB As Integer
            arrTaskName = Split(Value, "|")
            intUB = arrTaskName.Length - 1

            For intCnt = 0 To intUB
                If FnName <> "" Then
                    StrScript &= FnName & "('" & arrTaskName(intCnt) & "');"
                Else
                    FnExeCuteServerTasks(arrTaskName(intCnt))
                End If
            Next

            FnSplitTaskGrp = StrScript
        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Saves evTaskName in ViewState("ScrTaskName") and, if it is non-empty, registers the
    ''' client-side task script and then runs the server-side tasks. When the task name is empty,
    ''' nothing is registered and AsgnEntColintoStorage is not called.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim StrScript As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                StrScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript emits a given key only once per request. The separate keys
                ' therefore let a postback-driven call and an operational call both reach the
                ' browser in the same request.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScript)
                End If
                ' The second pass over the same list, with no function name, dispatches each task
                ' to FnExeCuteServerTasks on the server.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Runs only after both the client and server task passes, so it sees the dataset
                ' after any server-side task has run.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML block that maps each page control name to its display caption, with one
    ''' &lt;Table&gt; element per pair. A &lt;PageCtlCaption /&gt; entry means an empty caption, and
    ''' the PGCaption entry holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>" & _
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
    "    <PageCtlCaption />" & _
    "  </Table>" & _
    "  <Table>" & _
    "    <PageCtlName>InsGrpID</PageCtlName>" & _
    "    <PageCtlCaption />" & _
    "  </Table>" & _
    "  <Table>" & _
    "    <PageCtlName>IsRvrsl</PageCtlName>" & _
    "    <PageCtlCaption>Reversal</PageCtlCaption>" & _
    "  </Table>" & _
    "  <Table>" & _
    "    <PageCtlName>Narration</PageCtlName>" & _
    "    <PageCtlCaption>Narration</PageCtlCaption>" & _
    "  </Table>" & _
    "  <Table>" & _
    "    <PageCtlName>OprBrID</PageCtlName>" & _
    "    <PageCtlCaption>OprBrID</PageCtlCaption>" & _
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
    "    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>" & _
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
        Finally
        End Try
    End Function


#End Region ' Task functions

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            ' The three recognized task names each return at once without doing any server work,
            ' and any other name falls through the Select with no effect. In every case the
            ' function returns without a value.
            Select Case TaskName 'Determine which Server Task has to be called

                Case "CreditTxn"
                    Exit Function
                Case "DebitTxn"
                    Exit Function
                Case "HideKeyFlds"
                    Exit Function
            End Select
        Catch
            Throw
        Finally
        End Try
    End Function

End Class
End Namespace

#End Region    ' End of Region Page Class Declaration
