' Code-behind for a miscellaneous transaction entry page built around a shared dataset, dsFlds.
' FnClearDataset resets dsFlds to one blank row per table, and FnShowNonKeyFlds switches between
' the key control (TXTFASTxnID) and the detail controls. Four entry points serialize dsFlds to
' XML, send it to objOMan, load the reply back into dsFlds and return its status. Each then calls
' FnExecuteTask, which reads a pipe-separated task list. It emits one client-side FnExecuteTasks
' call per task and dispatches the same names to server-side handlers.
#Region "Imports"

Imports TTUtility
Imports System.Data
Imports System.Web
Imports System.Web.UI

Imports WELNONOFRW.FRW
Imports TTDataAccess.DataAccessManager
Imports WELNONO.FAS.OM
Imports System
Imports System.Convert
Imports System.Web.UI.WebControls
Imports TTDataAccess
Imports DAL_FAS

#End Region

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

#Region "Decalarations"

#End Region '---- End of Decalarations ----


#Region "User Functions"

    ''' <summary>
    ''' Makes sure each of the five tables has at least one row, then resets only row 0; any extra
    ''' rows are left as they are. A table missing from dsFlds makes Tables(...) return Nothing, so
    ''' the .Rows access throws and the exception is rethrown to the caller.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drCntrlDataRow As DataRow
                drCntrlDataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCntrlDataRow)
            End If

            ' The grid record count and the debit and credit amounts reset to 0; every other
            ' control column is reset to an empty string.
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
                Dim drCntrlDataRow As DataRow
                drCntrlDataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drCntrlDataRow)
            End If

            ' Every header column, including percentages and amounts such as STPercent and STAmt,
            ' is reset to an empty string rather than 0.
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
                .Item("StCode") = ""
                .Item("GSTNo") = ""
                .Item("GST") = ""
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drCntrlDataRow As DataRow
                drCntrlDataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drCntrlDataRow)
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
                Dim drCntrlDataRow As DataRow
                drCntrlDataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCntrlDataRow)
            End If
            ' Page-behaviour flags such as DisableAll are reset along with the data, so a cleared
            ' page starts with them blank.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' Here only the row is guaranteed to exist; the clearing itself is done by
            ' ProcClearOMTaskDS, which is given the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drCntrlDataRow As DataRow
                drCntrlDataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drCntrlDataRow)
            End If
            Call ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            ' Rethrowing with a bare Throw keeps the original stack trace; every method in this
            ' region catches and rethrows this way.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Key and non-key controls always get opposite states: True enables
    ''' FnEnableCtls/FnEnableSubCtls and disables FnEnableKeyCtls/FnEnableSubKeyCtls, and False does
    ''' the reverse. On a child page all four parent-form groups are disabled whatever the argument.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            'Check Whether Call is from Child or not
            If IsChildPage = True Then   'Call is from Child Page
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
            ' Focus follows whichever group was just enabled; callers that set focus themselves
            ' pass IsSetFocus False.
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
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
    ''' Both branches do the same thing: focus moves to TXTFASTxnID only while it is enabled, so
    ''' after FnShowNonKeyFlds(True) has disabled the key controls this call sets no focus.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then    'Call from Child
                If TXTFASTxnID.Enabled = True Then
                    Me.SetFocus("TXTFASTxnID")
                End If
            Else
                If TXTFASTxnID.Enabled = True Then
                    Me.SetFocus("TXTFASTxnID")
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sequence: copy the controls into dsFlds, stamp evDateTime, serialize and send to FnSetToDB.
    ''' RtnDs(1) is the returned XML, merged back into dsFlds, and RtnDs(0) is the value returned.
    ''' FnExecuteTask runs last, after the reply is loaded.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim RtnDs() As String
            Call Me.FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeSpan text; at
            ' 14:05:09.5 the time part reads "14:05:09.5000000".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            RtnDs = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RtnDs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = RtnDs(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Performs exactly the same steps and the same FnSetToDB call as FnExecuteValues.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Dim RtnDs() As String
            Call Me.FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            RtnDs = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RtnDs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = RtnDs(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip, but through FnCallFrmUIEvent, which also receives the name of the control
    ''' and the event that fired.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim RtnDs() As String
            Call Me.FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            RtnDs = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RtnDs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = RtnDs(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other entry points, it does not call FnAssignToDataset, so dsFlds is sent as it
    ''' currently stands, with only evDateTime updated.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim RtnDs() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            RtnDs = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RtnDs(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = RtnDs(0)
            Call FnExecuteTask()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|" and works in one of two modes. With FnName "FnExecuteTasks",
    ''' "CreditTxn|HideKeyFlds" becomes
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With an empty FnName, each
    ''' item goes to FnExeCuteServerTasks and the function returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrArr() As String
            StrArr = Split(Value, "|")

            Dim InI As Integer
            Dim intLastArrNo As Integer
            intLastArrNo = StrArr.Length - 1
            For InI = 0 To intLastArrNo
                If FnName <> "" Then
                    ' Task names are placed inside single quotes unescaped, so a name containing a
                    ' quote would break the generated script.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & StrArr(InI) & "');"
                Else
                    FnExeCuteServerTasks(StrArr(InI))
                End If
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The task list is kept in ViewState so it persists with the page. Client script is registered
    ''' first, then the same list is run through the server-side handlers, then
    ''' AsgnEntColintoStorage is called.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task list means none of the script, dispatch or storage steps run.
            If ViewState("ScrTaskName") <> "" Then
                Dim ScrScript As String
                ScrScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript keeps only the first script registered under a given key
                ' in a request. IsFromPB picks a separate key so both scripts can be emitted in
                ' one request.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", ScrScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScrScript)
                End If
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list of control names and display captions, each in its own
    ''' &lt;Table&gt; under &lt;DETAIL&gt;. Entries such as BOID and IBTNo have an empty caption
    ''' element. The GST caption keeps its trailing space, and new entries must keep the string
    ''' well-formed.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "" _
        + "<DETAIL>" _
        + "  <Table>" _
        + "    <PageCtlName>AcctID</PageCtlName>" _
        + "    <PageCtlCaption>Account ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>BOID</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>BrID</PageCtlName>" _
        + "    <PageCtlCaption>Branch ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>BusnDt</PageCtlName>" _
        + "    <PageCtlCaption>Business Date</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>CrAmt</PageCtlName>" _
        + "    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>DrAmt</PageCtlName>" _
        + "    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>FASTxnID</PageCtlName>" _
        + "    <PageCtlCaption>Transaction ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>GlHeadID</PageCtlName>" _
        + "    <PageCtlCaption>GL Head ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>IBTNo</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>InsGrpID</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>Narration</PageCtlName>" _
        + "    <PageCtlCaption>Narration</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>OprBrID</PageCtlName>" _
        + "    <PageCtlCaption>OprBrID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>OptnID</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>OptnType</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>OptnTypeID</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>PGCaption</PageCtlName>" _
        + "    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>PrdID</PageCtlName>" _
        + "    <PageCtlCaption>Product ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>TranDet</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>TxnCyID</PageCtlName>" _
        + "    <PageCtlCaption>Currency ID</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>TxnIDHdr</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>TxnInsGrpSlNo</PageCtlName>" _
        + "    <PageCtlCaption />" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>TxnType</PageCtlName>" _
        + "    <PageCtlCaption>Transaction Type</PageCtlCaption>" _
        + "  </Table>" _
        + "  <Table>" _
        + "    <PageCtlName>ValueDt</PageCtlName>" _
        + "    <PageCtlCaption>Value Date</PageCtlCaption>" _
        + "  </Table><Table>" _
        + "    <PageCtlName>StCode</PageCtlName>" _
        + "    <PageCtlCaption>State Code</PageCtlCaption>" _
        + "  </Table><Table>" _
        + "    <PageCtlName>GSTNo</PageCtlName>" _
        + "    <PageCtlCaption>GST Code</PageCtlCaption>" _
        + "  </Table>" _
        + " <Table>" _
        + "    <PageCtlName>GST</PageCtlName>" _
        + "    <PageCtlCaption>GST </PageCtlCaption>" _
        + "  </Table></DETAIL>"
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Names are matched case-sensitively. A match runs that case, whose body holds no statements
    ''' here, and any other name matches nothing, so the method returns without side effects either
    ''' way.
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

#End Region

End Class

End Namespace
