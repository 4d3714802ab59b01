' Code-behind for a web page that enters and submits a miscellaneous transaction with instrument
' details and a detail grid, keeping field values in the dataset dsFlds and the collection array
' ColnEntVar. Enable helpers switch the screen between a key-entry state and a detail-entry state,
' toggling text boxes together with the lookup buttons' disabled flag and CSS class. Each server
' round trip stamps evDateTime, serializes ColnEntVar and dsFlds to XML, passes it to objOMan,
' loads the reply XML back into the same objects and then calls FnExecuteTask. FnExecuteTask reads
' the task names in evTaskName, emits a client script calling FnExecuteTasks for each, and
' dispatches the same names on the server.
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Passed to objXmlMsg.FuncGetXMLString each time a reply is loaded back into ColnEntVar and
    ''' dsFlds.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Detail XML schema passed along on every reply load in the four round-trip functions.
    ''' </summary>
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Holds the screen's tables (TBLCONTROL, INT_tMiscTxnHdr, INT_tMiscTxnDet, TBLCONTROLDEF,
    ''' TBLOMTASK); this code reads and resets them through row 0 only, which is why FnClearDataset
    ''' creates that row when a table is empty.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Entity variable collections serialized together with dsFlds on every call to objOMan and
    ''' refilled from its reply.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' When True, FnShowNonKeyFlds disables every parent-form control group instead of letting it
    ''' mirror this page's state.
    ''' </summary>
    Dim IsChildPage As Boolean

    ''' <summary>
    ''' Lookup buttons with the TTFTXT prefix are HTML buttons switched through Disabled and
    ''' restyled by CSS class, while the text, date and drop-down controls use Enabled.
    ''' </summary>
    Protected WithEvents TTFTXTFASTxnID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTGlHeadID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTFTXTPrdID As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTFASTxnID As Global.TTtext.FRW.TTtext
    Protected WithEvents CBOInstrTypCd As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TTNInstrNo As Global.TTtext.FRW.TTtext
    Protected WithEvents TTFTXTDrawnBnk As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TXTDrawnBnk As Global.TTtext.FRW.TTtext
    Protected WithEvents TXTDrawnBr As Global.TTtext.FRW.TTtext
    Protected WithEvents TTDInstrDt As Global.TTDateWeb.TTControl.TTDateWeb
    Protected WithEvents TTCInstrAmt As Global.TTtext.FRW.TTtext
    Protected WithEvents TTFTXTDrawnBr As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents TTNChequeNo As Global.TTtext.FRW.TTtext

#Region "  Screen Captions Configuration  "

#Region "  Key/Non-Key Fields Configuration  "
    '+++ Configuration Code. Can be Modified carefully if needed
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)  '+++ Enables  Primary Key Field Information Controls
        Try
            ' FnShowNonKeyFlds passes Not ShwNonKeyflds here, so these fields are editable only
            ' while the detail fields are locked, and the reverse.
            TXTFASTxnID.Enabled = Enabled
            LBLBusnDt.Enabled = Enabled
            CBOInstrTypCd.Enabled = Enabled
            TTNInstrNo.Enabled = Enabled
            TTCInstrAmt.Enabled = Enabled
            TTDInstrDt.Enabled = Enabled
            TXTDrawnBnk.Enabled = Enabled
            TXTDrawnBr.Enabled = Enabled
            TTNChequeNo.Enabled = Enabled


        Catch
            ' A bare Throw rethrows with the original stack trace; the Try blocks throughout add
            ' no handling of their own.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Has no body; FnShowNonKeyFlds calls it alongside the other parent-form toggles, so controls
    ''' added here follow the same key/detail switching.
    ''' </summary>
    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)  '+++ Enables  Primary Key field of the SubForms.This is to invoke the SubForm in View Mode
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)  '+++ Enables  Primary Key field of the SubForms.This is to invoke the SubForm in View Mode
        Try

            ' Disabled is the inverse of Enabled because these are HTML input buttons.
            TTFTXTFASTxnID.Disabled = Not Enabled
            TTFTXTDrawnBr.Disabled = Not Enabled
            TTFTXTDrawnBnk.Disabled = Not Enabled

            ' Clearing the class first leaves exactly one of the two styles, find or finddisabled,
            ' on each button after the branch below.
            TTFTXTFASTxnID.Attributes.Remove("Class")
            TTFTXTDrawnBr.Attributes.Remove("Class")
            TTFTXTDrawnBnk.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
                TTFTXTDrawnBr.Attributes.Add("Class", "find")
                TTFTXTDrawnBnk.Attributes.Add("Class", "find")

            Else
                TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
                TTFTXTDrawnBr.Attributes.Add("Class", "finddisabled")
                TTFTXTDrawnBnk.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function
    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)  '+++ Enables Sub Form Data Grid Controls 
        Try
        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubCtls(ByVal Enabled As Boolean)  '+++ Enables Sub Form Data Grid Controls
        Try
            ' Same pattern for the detail grid's lookup buttons; FnShowNonKeyFlds passes
            ' ShwNonKeyflds itself, so these are live only in the detail-entry state.
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled

            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            TTFTXTGlHeadID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
                TTFTXTAcctID.Attributes.Add("Class", "find")
                TTFTXTGlHeadID.Attributes.Add("Class", "find")

            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
                TTFTXTGlHeadID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' With SetXml True, copies column CtlName of row 0 of table TableName into the hidden field
    ''' Hdnxml; with False nothing happens. A table with no rows raises an exception here, which is
    ''' rethrown.
    ''' </summary>
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                ' For example, CtlName TranDet_GrdXml with TableName TBLCONTROL puts the grid XML
                ' held in that column into Hdnxml.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If


        Catch
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Puts the dataset in a blank state: each table gets a row if it has none, and row 0's fields
    ''' are set to empty strings or 0, so the next XML serialization carries blank values instead of
    ''' the previous transaction's.
    ''' </summary>
    Function FnClearDataset() '+++ Assigns all rows in Tables in the Dataset to empty (Greyed)
        Try
            ' Only row 0 is reset; any further rows already present are left as they are.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' Counters, amounts and numbers are reset to 0 rather than empty text.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("InstrTyp") = ""
                .Item("InstrNo") = 0
                .Item("InstrAmt") = 0
                .Item("InstrDt") = ""
                .Item("DrawnBnk") = ""
                .Item("DrawnBr") = ""
                .Item("ChequeNo") = 0
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dr)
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
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            ' Flags such as DisableAll are cleared to empty text, not False.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ' TBLOMTASK only gets its row here; resetting its columns is left to
            ' ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches between key entry (ShwNonKeyflds False: key fields and their lookups editable,
    ''' detail locked) and detail entry (True: the reverse). Focus moves to the first detail or key
    ''' control unless IsSetFocus is False.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' A child page locks all parent-form groups whatever the requested mode; otherwise the
            ' parent follows the same split as this page.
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
    ''' Focuses TXTFASTxnID only when it is enabled, so in the detail-entry state the call does
    ''' nothing; IsChildPage does not change the outcome.
    ''' </summary>
    Function FnFocusToFirstKCtl()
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

#End Region

#Region "Standard Button Functions "
    ''' <summary>
    ''' Submits the screen after FnAssignToDataset fills the dataset. arrRes(1) is the reply XML
    ''' loaded back into ColnEntVar and dsFlds, and arrRes(0) is returned to the caller.
    ''' </summary>
    Function FnExecuteValues()  '+++ This function can be called to make a standard call complete state
        Try

            FnAssignToDataset()  '+++ This Calls Methods which Assign Values To OM & Dataset
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeOfDay text
            ' such as 14:05:09.1234567.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrRes() As String

            arrRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is loaded before FnExecuteTask so that the task names it reads come from
            ' this call's reply.
            objXmlMsg.FuncGetXMLString(arrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = arrRes(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Same round trip through FnSetToDB as FnExecuteValues, including the reload and task
    ''' execution.
    ''' </summary>
    Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrRes() As String

            arrRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = arrRes(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function
#End Region

#Region "UI Events and Page Initialization Codes "

    ''' <summary>
    ''' Forwards a control event, named by CtlName and EventName, to objOMan.FnCallFrmUIEvent with
    ''' the current screen state, then reloads the reply, runs its tasks and returns arrRes(0).
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrRes() As String

            arrRes = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = arrRes(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' First round trip for the page through objOMan.FnInitPage. Unlike the other calls it skips
    ''' FnAssignToDataset, so dsFlds and ColnEntVar are sent as they stand.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arrRes() As String
            arrRes = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = arrRes(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Task to be performed in Server using Javacript call from client"

    ''' <summary>
    ''' Splits a pipe-separated task list. With FnName set it builds one JavaScript call per task:
    ''' CreditTxn|HideKeyFlds with FnExecuteTasks gives
    ''' FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');. With an empty FnName it hands
    ''' each task to FnExeCuteServerTasks instead and returns Nothing, since strJS is never
    ''' assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim Arr() As String = Split(Value, "|")
            Dim strJS As String
            For i As Integer = 0 To UBound(Arr)
                If FnName <> "" Then
                    strJS += FnName & "('" & Arr(i) & "');"
                Else
                    FnExeCuteServerTasks((Arr(i)))
                End If
            Next
            Return strJS
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evTaskName into ViewState so it persists across postbacks; when it is non-empty, emits
    ''' the client task script, then runs the same tasks on the server before AsgnEntColintoStorage
    ''' is called.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If Me.ViewState("ScrTaskName") <> "" Then
                Dim Js As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Two script keys let a call flagged IsFromPB register its script beside a normal
                ' ExecuteTask script in the same response, since a second registration under a key
                ' already used in that response is ignored.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", Js)
                Else
                    RegisterStartupScript("DefaultExecuteTask", Js)
                End If
                ' The empty function name makes FnSplitTaskGrp dispatch each task on the server;
                ' its return value is not needed.
                FnSplitTaskGrp(Me.ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns fixed caption XML in which each Table pairs a page control name with its display
    ''' caption; an empty PageCtlCaption element marks a control without a caption, and PGCaption
    ''' carries the page title.
    ''' </summary>
    Function FnXMLforCaption() As String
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
              "  </DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Handles one task name from the list split by FnSplitTaskGrp; a name that matches no Case
    ''' passes through without error.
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
