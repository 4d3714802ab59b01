' Code-behind for a miscellaneous transaction page. It keeps its form state in the DataSet dsFlds:
' a control table, a transaction header table, a transaction detail table, a control-definition
' table and a task table. Execute, print, UI-event and page-init requests all follow the same
' round trip. The page copies its controls into dsFlds and stamps evDateTime, serializes dsFlds to
' XML and passes it to objOMan. It then loads the returned XML back into dsFlds and runs the task
' names the response leaves in evTaskName. Those tasks run once as browser script and once through
' a server-side dispatcher, and the page also toggles key versus non-key controls and supplies a
' caption map.
#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Xml.XPath


Imports WELNONO
Imports WELNONOFRW
Imports WELNONOFRW.ConfigProvider
Imports WELNONOFRW.CDBConstant
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.GlobalFunctions

#End Region
Namespace WELNONO
Partial Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page
#Region "Page Specific Declarations"
#End Region
#Region "Frame Work Generated Functions"
#Region "Variables Declaration"
#End Region
#Region "Page Clear Functions"
    ''' <summary>
    ''' Gives each table a first row if it has none, then resets that row. Counters and amounts are
    ''' set to 0 and every other listed field to an empty string. Only Rows(0) is reset, so any
    ''' further rows are left as they are.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            ' The blank row is added first because the With block below indexes Rows(0), which
            ' would throw on an empty table.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    .Item("IBTNo") = ""
                    .Item("TranDet_GrdXml") = ""
                    .Item("TranDet_TotXml") = ""
                    .Item("TranDet_DelRows") = ""
                    .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                    .item("OprBrID")=""
                    .item("BOID")=""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                Dim dr As DataRow
                dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            End If
                With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                    .Item("FASTxnID") = ""
                    .Item("IsRvrsl") = ""
                    .Item("BusnDt") = ""
                    .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim dr As DataRow
                dr = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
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
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = ""
                    .Item("URL") = ""
                    .Item("DynTlBrChange") = ""
                    .Item("DisableAll") = ""
            End With
            ' The task table is only guaranteed a row here; resetting its contents is left to
            ' ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' Rethrows the caught exception unchanged so callers see the original error and stack
            ' trace.
            Throw
        End Try
    End Function
#End Region
#Region "Disable and Enable Functions"
    ''' <summary>
    ''' On a standalone page, the parent's non-key controls follow the flag and its key controls get
    ''' the opposite. On a child page, all four parent groups are disabled whatever the flag. The
    ''' page's own controls always follow the flag, with key controls inverted. For example, True
    ''' enables the non-key fields, locks TXTFASTxnID's group and moves focus to the first non-key
    ''' control.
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
            ' Focus moves only when asked, so a caller can toggle enablement without stealing
            ' focus.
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
            ' SetFocus is called only while TXTFASTxnID is enabled, on both child and standalone
            ' pages.
            If IsChildPage Then
                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            Else
                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Execute Task Functions"
    ''' <summary>
    ''' The order matters. FnAssignToDataset must run before serialization so the XML carries the
    ''' current input. The response must be loaded back into dsFlds before FnExecuteTask, because
    ''' that method reads evTaskName from the refreshed data. Element 0 of the returned array is the
    ''' method's result and element 1 is the XML to reload.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text. For
            ' example, 14:05:30.5 gives the formatted date followed by "  14:05:30.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim StrOut() As String
            StrOut = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrOut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrOut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Takes the same path as FnExecuteValues through FnSetToDB, but its return type is declared as
    ''' Object.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim StrOut() As String
            StrOut = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrOut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrOut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Ui Event Trigger Function"
    ''' <summary>
    ''' Sends the name of the control and the event that fired along with the dataset XML, so
    ''' objOMan can act on that specific UI event. Element 0 of the result is returned as a string.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim StrOut() As String
            StrOut = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
           objXmlMsg.FuncGetXMLString(StrOut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrOut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Page Init Function"
    ''' <summary>
    ''' Unlike the other round trips, this does not call FnAssignToDataset first, so dsFlds is sent
    ''' exactly as it stands.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            Dim StrOut() As String

            StrOut = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrOut(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = StrOut(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Page Setting Task Related functions"
    ''' <summary>
    ''' Splits a pipe-separated task list. With a function name it returns one JavaScript call per
    ''' task: "CreditTxn|HideKeyFlds" with "FnExecuteTasks" yields
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With an empty name it runs
    ''' each task through FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim ArrayValue() As String
            ArrayValue = Split(Value, "|")
            Dim i, intLen As Integer
            intLen = ArrayValue.Length - 1

            For i = 0 To intLen
             
                    ' Each element is checked on its own, so an empty element between pipes still
                    ' produces a call or a server dispatch.
                    If FnName <> "" Then
                    FnSplitTaskGrp &= FnName & "('" & ArrayValue(i) & "');"
                    Else
                        FnExeCuteServerTasks(ArrayValue(i))
                    End If
               
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves evTaskName in ViewState so the task list survives to later postbacks, and does nothing
    ''' when the list is empty. Otherwise the same list drives both the browser script and the
    ''' server-side tasks, and entity columns are saved afterwards.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = Me.FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim strScript As String
                    strScript = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                    ' Two script keys are used because RegisterStartupScript keeps only the first
                    ' script registered under a key. The page-build path (IsFromPB) and later
                    ' calls therefore do not suppress each other within one request.
                    If Not IsFromPB Then
                        RegisterStartupScript("ExecuteTask", strScript)
                    Else
                        RegisterStartupScript("DefaultExecuteTask", strScript)
                    End If
                        ' Called here with an empty function name so the same task names are also
                        ' dispatched on the server.
                        FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                            AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Rtn XML form Caption"
    ''' <summary>
    ''' Maps each control name to its display caption. Entries with an empty PageCtlCaption element
    ''' have no caption text.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Page Specific Functions"
    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp. A name matching none of the cases
    ''' passes through without effect, as do the listed names.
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

#End Region
End Class
End Namespace
