' Code-behind for an ASP.NET page that edits a miscellaneous transaction held in the shared
' dataset dsFlds. One set of methods enables, disables and restyles the key and non-key controls,
' and another resets dsFlds to blank defaults. The round-trip methods follow a fixed order: copy
' page values into dsFlds, stamp evDateTime, serialize with objXmlMsg, send to objOMan, then load
' the reply back into dsFlds. FnExecuteTask then reads the returned evTaskName, emits a client
' script call for each task and dispatches the same names on the server. ViewState("ScrTaskName")
' keeps the last task list across postbacks.
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.EventArgs
Imports Microsoft.VisualBasic
Imports WELNONO.FAS.OM
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPV
    Inherits system.web.ui.page

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Lookup text inputs take their state from Enabled, and their Class attribute is set to "find"
    ''' when enabled or "finddisabled" when not, so the look follows the state.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            'AJAX Handlers   START
            TTFTXTBrID.Disabled = Not (Enabled)
            TTFTXTPrdID.Disabled = Not (Enabled)
            TTFTXTAcctID.Disabled = Not (Enabled)
            TTFTXTGlHeadID.Disabled = Not (Enabled)
            ' Any earlier class value is removed first, so the branch below alone decides the
            ' final class for each of the four inputs.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            TTFTXTGlHeadID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrID.Attributes.add("Class", "find")
                TTFTXTPrdID.Attributes.add("Class", "find")
                TTFTXTAcctID.Attributes.add("Class", "find")
                TTFTXTGlHeadID.Attributes.add("Class", "find")
            Else
                TTFTXTBrID.Attributes.add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.add("Class", "finddisabled")
                TTFTXTGlHeadID.Attributes.add("Class", "finddisabled")
            End If
            'AJAX Handlers   END
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Acts only when SetXml is True, copying column CtlName from the first row of TableName into
    ''' the hidden field Hdnxml. When SetXml is False nothing happens. The table must already hold a
    ''' row, which FnClearDataset guarantees for the tables it prepares; otherwise the access fails
    ''' and the exception is rethrown.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            'Handle Detail Table Controls
            If SetXml = True Then
                Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0).Item(CtlName), String)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Gives each of the five tables a row zero and resets that row to defaults: text columns get
    ''' "" and counters and amounts get 0. Only row zero is reset, and any further rows are left as
    ''' they are. Later code reads Rows(0) of these tables without checking, so this should run
    ''' before such reads.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            ' A row is created only when the table is empty, and an existing row is reused, so
            ' repeated calls never add a second row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drTBLCONTROL As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' Record count and amounts are numeric columns, so they reset to 0 rather than to
                ' an empty string.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim drINT_tMiscTxnHdr As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drINT_tMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drINT_tMiscTxnDet As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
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
                Dim drTBLCONTROLDEF As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK gets its row here, but its columns are reset by ProcClearOMTaskDS below
            ' rather than one by one.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drTBLOMTASK As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ProcClearOMTaskDS(dsFlds)

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the page between key-entry mode and detail mode, where the key groups always get
    ''' the opposite of ShwNonKeyflds. For example, True enables the detail and sub controls,
    ''' disables the key and sub-key controls, and moves focus to the first detail control.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page every parent-form group is disabled whatever the mode, and only this
            ' page's own controls below follow ShwNonKeyflds.
            If IsChildPage Then
                'Disable the complete BP
                'Master header key
                FnEnableParentFrmCtls(False)
                'Master header subkey
                FnEnableParentFrmSubCtls(False)
                'Master header Keys
                FnEnableParentFrmKeyCtls(False)
                'Master header subkeys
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

            ' IsSetFocus defaults to True, so callers must pass False to change modes without
            ' moving the cursor.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Focus goes to TXTFASTxnID only when it is enabled, so a disabled key field never receives
    ''' focus.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            Else
                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The order matters. FnAssignToDataset must run first so the sent XML holds the current page
    ''' values. FnSetToDB returns an array: element 1 is reply XML that FuncGetXMLString loads back
    ''' into dsFlds, and element 0 is the message returned to the caller. FnExecuteTask has to come
    ''' last because it reads evTaskName from the reply already loaded into dsFlds.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset() 'dont remove #Assign_Dataset
            Dim strMsgString() As String
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day; the False flag is passed through unchanged.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strMsgString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'dont remove #SetToDB
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'dont remove #GetXMLString
            FnExecuteValues = strMsgString(0)
            FnExecuteTask() 'dontremove #ExecuteTask

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence as FnExecuteValues, including the FnSetToDB call, and returns
    ''' element 0 of the reply.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset() 'dont remove #Assign_Dataset
            Dim strMsgString() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strMsgString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'dont remove #SetToDB
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'dont remove #GetXMLString
            FnPrintValues = strMsgString(0)
            FnExecuteTask() 'dontremove #ExecuteTask

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip, but the serialized dataset goes to FnCallFrmUIEvent together with the name
    ''' of the control and the event that fired, and the returned element 0 is the caller's message.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset() 'dont remove #Assign_Dataset
            Dim strMsgString() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strMsgString = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride) 'dont remove #UIEvent
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'dont remove #GetXMLString


            FnUIEventRtnFuncs = strMsgString(0)
            FnExecuteTask() 'dontremove #ExecuteTask

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Unlike the other round trips this does not call FnAssignToDataset, so dsFlds is sent exactly
    ''' as it stands, typically the defaults from FnClearDataset.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim strMsgString() As String
            strMsgString = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsgString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strMsgString(0)
            FnExecuteTask() 'dontremove #ExecuteTask

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|" and handles each task name in one of two ways. With FnName set, it
    ''' builds script text; for example, "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With FnName empty, each name goes to
    ''' FnExeCuteServerTasks and nothing is accumulated.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim AryStr() As String
            AryStr = Split(Value, "|")
            Dim intLoop1 As Integer
            Dim IntLoop0 As Integer
            intLoop1 = AryStr.Length - 1
            For IntLoop0 = 0 To intLoop1
                If FnName <> "" Then
                    ' The function's return variable starts as Nothing, which the & operator
                    ' treats as an empty string, so the first pass needs no initialisation.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & AryStr(IntLoop0) & "');"
                Else
                    FnExeCuteServerTasks(AryStr(IntLoop0))
                End If
            Next IntLoop0
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the task list in ViewState and, when it is not empty, registers client calls,
    ''' dispatches the same names on the server, then moves the entity collection into storage.
    ''' IsFromPB selects between two script keys. Startup scripts registered under the same key are
    ''' emitted only once per response, so the separate keys let both scripts appear in one
    ''' response.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim ScriptToRun As String
            ' An empty task name skips the script, the server dispatch and the storage step alike.
            If ViewState("ScrTaskName") <> "" Then
                ScriptToRun = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", ScriptToRun)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScriptToRun)
                End If
                ' The return value is ignored here; the call is made only for its server-side
                ' dispatch of each task.
                FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "")

                ''Execution of colln to storage 
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns fixed XML that pairs page control names with display captions. Entries written as a
    ''' self-closing PageCtlCaption have an empty caption. The PGCaption entry carries the page
    ''' title rather than a field label.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "" & _
            "<DETAIL>" & _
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
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Called once per task name by FnSplitTaskGrp when no script function is given; a name that
    ''' matches no Case falls through with no action.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            Select Case TaskName
                Case "CreditTxn"
                Case "DebitTxn"
                Case "HideKeyFlds"
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
