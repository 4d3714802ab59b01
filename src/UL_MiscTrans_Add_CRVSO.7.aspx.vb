' Holds the form-side logic of a transaction entry page that keeps its field values in a shared
' dataset, dsFlds. Before a server call, the page copies the UI into dsFlds, stamps evDateTime and
' serializes the dataset to XML for objOMan. The XML that comes back is loaded into dsFlds again.
' Every round trip then ends in FnExecuteTask, which reads the returned evTaskName list. It emits
' one JavaScript call per task name and passes the same names to FnExeCuteServerTasks. Other
' helpers reset the dataset rows, switch controls between key-entry and detail-entry mode, and
' supply a caption map.
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Trace
Imports TTSelector.TTSelector
Imports TTDateWeb.TTDateCtl
Imports TTDateWeb.TTDateFmt
Imports TTDateWeb.dateSelectType
Imports WELNONOFRW.FRW.TTXMLMessage
Imports Xml
Imports System.Math
Imports System.Web.Security.AntiXss
Imports FAS.OM
Imports FAS.DL


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page

    'For Query String values

    Public Function FnClearDataset() 'To clear the dataset tables row
        ' Each table first gets a row if it is empty, because the With blocks below write to
        ' Rows(0) and would fail on an empty table. Only row 0 is reset; any further rows keep
        ' their values.
        Try
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drTBLCONTROL As DataRow
                drTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' Count and amount columns are reset to 0 and text columns to empty strings, so
                ' numeric fields start from zero rather than blank.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim drINT_tMiscTxnHdr As DataRow
                drINT_tMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drINT_tMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drINT_tMiscTxnDet As DataRow
                drINT_tMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow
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
                Dim drTBLCONTROLDEF As DataRow
                drTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' TBLOMTASK gets the same at-least-one-row guarantee, but its columns are cleared by
            ' ProcClearOMTaskDS, which receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drTBLOMTASK As DataRow
                drTBLOMTASK = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drTBLOMTASK)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' The bare Throw rethrows the original exception with its stack intact; every method
            ' here uses the same pattern, so errors reach the caller unchanged.
            Throw

        End Try
    End Function
    ''' <summary>
    ''' ShwNonKeyflds = True enables the non-key (detail) controls and disables the key controls;
    ''' False does the reverse. On a child page, the parent form's controls are all disabled
    ''' whatever the argument is, and only this page's own controls follow the flag.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then 'To Enable tht perticular key control
                FnEnableParentFrmCtls(False) 'Enables the subpage  ubcontroles only
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False) 'Enables the subpage  ubcontroles only
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds) 'Enables the subpage  ubcontroles only
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds) 'Enables the subpage  ubcontroles only
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds) 'Enables the enable property of the UI control
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds) 'Disables the key control
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Focus follows the mode: the first non-key control when details are shown, otherwise
            ' the first key control. Passing IsSetFocus = False leaves focus where it is.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            ' Both branches run the same check, so the child-page flag makes no difference here;
            ' focus moves only when TXTFASTxnID is enabled.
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

        End Try
    End Function


    ''' <summary>
    ''' FnAssignToDataset must run first so that the current UI values are serialized. FnSetToDB
    ''' returns a string array: element 0 becomes this function's result and element 1 is XML that
    ''' FuncGetXMLString loads back into dsFlds. FnExecuteTask runs last because it reads evTaskName
    ''' from that reloaded data.
    ''' </summary>
    Public Function FnExecuteValues()  'Save the values in the table
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then
            ' TimeOfDay.ToString. For 2:05:09.5 PM this gives the formatted date followed by "
            ' 14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim strResults() As String
            strResults = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Res="0|1|2"
            objXmlMsg.FuncGetXMLString(strResults(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)  'Putting the datas to Webpages
            FnExecuteValues = strResults(0)
            FnExecuteTask()

        Catch
            Throw

        End Try
    End Function
    ''' <summary>
    ''' Makes the same calls in the same order as FnExecuteValues, including FnSetToDB; only the
    ''' function name and its returned element 0 differ.
    ''' </summary>
    Public Function FnPrintValues()  'Save the values in the table
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim strResults() As String
            strResults = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Res="0|1|2"
            objXmlMsg.FuncGetXMLString(strResults(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'Putting the datas to Webpages
            FnPrintValues = strResults(0)
            FnExecuteTask()

        Catch
            Throw

        End Try
    End Function
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim strResults() As String
            ' Unlike a save, the control name and event name go to FnCallFrmUIEvent, so the server
            ' side can react to the specific UI event. The returned array is handled like the save
            ' result.
            strResults = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride) 'Res="0|1|2"
            objXmlMsg.FuncGetXMLString(strResults(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'Putting the datas to Webpages
            FnUIEventRtnFuncs = strResults(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnAssignToDataset is not called here, so the dataset is sent as it currently stands rather
    ''' than as the controls show it.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString)
            Dim strResults() As String
            strResults = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Res="0|1|2"
            objXmlMsg.FuncGetXMLString(strResults(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema) 'Putting the datas to Webpages
            FnPageInitFuncs = strResults(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|" and handles each piece. With FnName set, it builds a script string:
    ''' Value "A|B" with FnName "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');".
    ''' With FnName empty, it runs each piece through FnExeCuteServerTasks and returns Nothing,
    ''' because the result is never assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim TaskName() As String
            Dim cnt, i As Integer
            TaskName = Split(Value, "|")  'Split the task name
            cnt = TaskName.Length - 1
            For i = 0 To cnt
                If FnName <> "" Then
                    FnSplitTaskGrp = FnSplitTaskGrp + FnName + "('" + TaskName(i) + "');"
                Else
                    FnExeCuteServerTasks(TaskName(i))
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String

        Try
            ' The task list is kept in ViewState, so it is also present on the next postback. Each
            ' call overwrites it with the latest evTaskName from the dataset.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim strExecScr As String
            ' When the server returns no task names, no script is registered and no server task
            ' runs.
            If ViewState("ScrTaskName") <> "" Then 'to avoid the task execution if another task is executed form BackServer
                strExecScr = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"

                ' The two keys keep a button-click script separate from the normal one.
                ' RegisterStartupScript ignores a second registration under a key already used in
                ' the same request, so a second normal call in one request does not add another
                ' script.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strExecScr)
                Else 'Need to add all the session value to the storage before return the value from Button click.
                    RegisterStartupScript("DefaultExecuteTask", strExecScr)
                End If
                ' The same names are then run on the server, and AsgnEntColintoStorage follows
                ' once both the client and server task passes are set up.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list in which each Table element pairs a page control name with its
    ''' display caption. A self-closed PageCtlCaption means that control has no caption, and
    ''' PGCaption holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String

        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)

        Try

            ' Only the three listed task names are matched. Any other name, including an empty
            ' piece from a trailing "|", falls through without effect.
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
