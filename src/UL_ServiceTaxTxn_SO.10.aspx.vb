' Resets and drives the page's working dataset dsFlds, which keeps one working row per table for
' control, header, detail, default and task data. The execute, print, UI-event and page-init
' routines all make the same round trip. They copy screen values into dsFlds (page init skips this
' step) and stamp evDateTime. They then send dsFlds as XML to objOMan, load the returned XML back
' into dsFlds, and run the tasks named in evTaskName. FnExecuteTask turns the pipe-separated task
' list into a client startup script and also passes each task to the server-side task switch.
' Other routines set which controls are enabled and supply the caption XML.
Imports TTSelector
Imports TTtext
Imports TTDateWeb
Imports System.Web.UI.WebControls
Imports System.Web.UI
Namespace WELNONO
Partial Public Class [UL_ServiceTaxTxn_SO]
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Makes sure TBLCONTROL, INT_tMiscTxnHdr, INT_tMiscTxnDet, TBLCONTROLDEF and TBLOMTASK each
    ''' have a row 0, then resets that row's fields. The With blocks index Rows(0) directly, so each
    ''' row must exist before its block runs. Rows after the first are left as they are.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            'Setting Default Data
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim DR As DataRow
                DR = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(DR)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The grid record count and the debit and credit amounts reset to numeric zero,
                ' while every other field here resets to an empty string.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim DR As DataRow
                DR = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(DR)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("BrID1") = ""
                .Item("PrdID1") = ""
                .Item("GLHeadID1") = ""
                .Item("AcctID1") = ""
                .Item("DBrID1") = ""
                .Item("DPrdID1") = ""
                .Item("DGlHeadID1") = ""
                .Item("DAcctID1") = ""
                .Item("STApp") = ""
                .Item("STRegNo") = ""
                .Item("STPercent") = ""
                .Item("STAmt") = ""
                .Item("STEligiblePercentage") = ""
                .Item("STGrossAmt") = ""
                .Item("TDSApp") = ""
                .Item("TDSPanNo") = ""
                .Item("TDSPercent") = ""
                .Item("TDSAmt") = ""
                .Item("Narration1") = ""
                .Item("TLimit") = ""
                .Item("TCumAmt") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim DR As DataRow
                DR = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(DR)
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
                Dim DR As DataRow
                DR = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DR)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK gets its row here like the other tables, but its fields are reset by
            ' ProcClearOMTaskDS rather than inline.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim DR As DataRow
                DR = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(DR)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Key and non-key controls on this page are always set to opposite states. With ShwNonKeyflds
    ''' True, the main and sub controls are enabled and the key controls disabled; with False it is
    ''' the reverse. On a child page every parent-form group is disabled whatever the flag is.
    ''' Otherwise the parent form gets the same split as this page.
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
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' Focus goes to the first control of whichever group was just enabled, and only when
            ' IsSetFocus is left at its default of True.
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
    ''' Focus moves to TXTFASTxnID only if that box is enabled. Both branches of the child-page test
    ''' do the same thing, so IsChildPage does not change the outcome.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTFASTxnID.Enabled = True Then
                    SetFocus("TXTFASTxnID")
                End If
            Else
                If TXTFASTxnID.Enabled = True Then
                    SetFocus("TXTFASTxnID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Screen values are copied into dsFlds first, so the XML sent to FnSetToDB reflects current
    ''' input. The returned array holds the caller's return value in element 0 and the updated
    ''' dataset XML in element 1. The reload must come before FnExecuteTask, because that method
    ''' reads evTaskName from the refreshed data.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then the
            ' time-of-day string, such as the formatted date followed by "  14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim StrSeparateDBValues() As String
            StrSeparateDBValues = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrSeparateDBValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Dim RtnVal As String = StrSeparateDBValues(0)
            FnExecuteTask()
            Return RtnVal
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Takes the same path as FnExecuteValues: assign, stamp, FnSetToDB, reload, then run tasks,
    ''' returning element 0 of the result.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim StrSeparateDBValues() As String
            StrSeparateDBValues = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrSeparateDBValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Dim RtnVal As String = StrSeparateDBValues(0)
            FnExecuteTask()
            Return RtnVal
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Works like FnExecuteValues but calls FnCallFrmUIEvent with the control and event names, so
    ''' the handler can react to one specific control event. The result is returned as a string for
    ''' the caller to act on.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)

            Dim StrSeparateDBValues() As String
            StrSeparateDBValues = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrSeparateDBValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Dim RtnVal As String = StrSeparateDBValues(0)
            FnExecuteTask()
            Return RtnVal
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' FnAssignToDataset is not called here, so the dataset goes to FnInitPage as it currently
    ''' stands rather than being refreshed from screen controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim StrSeparateDBValues() As String
            StrSeparateDBValues = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrSeparateDBValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Dim RtnVal As String = StrSeparateDBValues(0)
            FnExecuteTask()
            Return RtnVal
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Splits Value on "|". With FnName set, it builds JavaScript calls; for example, Value "A|B"
    ''' with FnName "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty
    ''' FnName it passes each piece to FnExeCuteServerTasks instead, and the return value is never
    ''' assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrTaskGrp() As String
            Dim Cnt, MaxCnt As Integer
            StrTaskGrp = Split(Value, "|")
            MaxCnt = StrTaskGrp.Length - 1
            For Cnt = 0 To MaxCnt
                If FnName <> "" Then
                    ' The result builds up in the function's own name. On the first pass it is
                    ' Nothing, which VB concatenation treats as an empty string.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & StrTaskGrp(Cnt) & "');"
                Else
                    FnExeCuteServerTasks(StrTaskGrp(Cnt))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The task list is kept in ViewState so it persists across postbacks. The script key depends
    ''' on IsFromPB, so a normal run and a run flagged IsFromPB register under different keys and do
    ''' not replace each other. If evTaskName is empty, nothing is registered or executed.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim StrScripts As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", StrScripts)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScripts)
                End If
                ' The same task list is then run on the server through FnSplitTaskGrp with an
                ' empty function name. After that, AsgnEntColintoStorage is called.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns fixed XML that maps each page control name to its display caption, with PGCaption
    ''' holding the page title. Entries with an empty PageCtlCaption element have no caption text.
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
        End Try
    End Function

    ''' <summary>
    ''' Matches a task name from the pipe-separated list. The three listed names do nothing here,
    ''' and any other name passes through the Select without effect.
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

End Class
End Namespace
