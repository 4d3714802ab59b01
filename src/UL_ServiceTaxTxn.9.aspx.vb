' Code-behind for a transaction entry page that keeps its field values in the dsFlds dataset and
' exchanges them with the objOMan object as XML. The page clears the dataset, switches key and
' non-key controls on and off, and sends the dataset to the back end for execute, print, UI events
' and page initialisation. In each round trip, FnAssignToDataset copies control values into dsFlds
' first, then evDateTime is stamped and the dataset is serialised with ColnEntVar. The XML reply
' is loaded back into dsFlds before FnExecuteTask reads evTaskName, so that call must come last.
' Task names are kept in ViewState("ScrTaskName") and are dispatched both as client script and on
' the server.
#Region "Imports"

Imports TTSelector.FRW
Imports TTDataAccess.FRW
Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports OM_FAS
Imports WELNONO.FAS.OM
#End Region

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region "Functions at page level"

    ''' <summary>
    ''' Resets the page dataset to a single blank record. Each of the five tables gets a row if it
    ''' has none, and only row 0 of each table is overwritten, so any extra rows stay as they are.
    ''' The counter and the debit and credit totals are set to 0, while every other field is set to
    ''' an empty string.
    ''' </summary>
    Public Function FnClearDataset() As Object
        Try
            Dim dt1 As DataRow
            Dim dt2 As DataRow
            Dim dt3 As DataRow
            Dim dt4 As DataRow
            Dim dt5 As DataRow

            ' Row 0 is indexed right after this check, and indexing an empty DataRowCollection
            ' throws, so the row has to exist first.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dt5 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dt5)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The grid record count and the amount totals get numeric zeros rather than empty
                ' strings, so they stay usable as numbers after a reset.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                dt2 = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dt2)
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
                .Item("DStCode") = ""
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
                dt3 = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dt3)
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
                dt4 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dt4)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK only gets a row here; its fields are cleared by ProcClearOMTaskDS, which
            ' is given the whole dataset rather than the row.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dt1 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(dt1)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the page between key-entry mode and detail-entry mode. The key groups always get
    ''' the opposite state of the non-key groups. On a child page, every parent form group is
    ''' disabled whatever the flag says. For example, ShwNonKeyflds True on a normal page enables
    ''' the parent and page non-key controls, disables both sets of key controls, and moves focus to
    ''' the first non-key control.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        Try
            If (IsChildPage) Then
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
            ' Callers that set enabled states without moving the cursor pass IsSetFocus False.
            If (IsSetFocus) Then
                If ShwNonKeyflds = True Then FnFocusToFirstCtl() Else FnFocusToFirstKCtl()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Puts the cursor on the transaction ID key field, and only when that field is enabled; the
    ''' target is the same on child and normal pages.
    ''' </summary>
    Public Function FnFocusToFirstKCtl() As Object
        Try
            If (IsChildPage) Then
                If (TXTFASTxnID.Enabled) Then SetFocus("TXTFASTxnID")
            Else
                If (TXTFASTxnID.Enabled) Then SetFocus("TXTFASTxnID")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the current screen values to the back end through FnSetToDB and returns element 0 of
    ''' the reply. Element 1 is the XML that repopulates dsFlds, and FnExecuteTask then acts on any
    ''' task names in it. The timestamp is the date in Global_asax.DateFormat, two spaces, then the
    ''' time of day.
    ''' </summary>
    Public Function FnExecuteValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' StrErrMsg collects errors from serialisation; blnAllowOverride is passed through to
            ' the back end unchanged.
            Dim strTmp As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' This rebuilds dsFlds from the reply before FnExecuteTask reads evTaskName, so the
            ' tasks it runs are the ones the back end just returned.
            objXmlMsg.FuncGetXMLString(strTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the same FnSetToDB round trip as FnExecuteValues, and the dataset's state decides
    ''' what the back end does with the call.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strTmp As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the dataset to FnCallFrmUIEvent along with the control name and event name, so the
    ''' back end can tell which control raised the event. It returns element 0 of the reply and
    ''' applies element 1 to dsFlds.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strTmp As String() = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = strTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this does not call FnAssignToDataset, so it sends dsFlds
    ''' exactly as it stands when the page is first requested.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        'Any common tasks to be preformed when page is called is done here
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strTmp As String() = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits a pipe-separated task list and handles each name in one of two ways. With a function
    ''' name, it builds a chain of JavaScript calls, so "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty function name, it passes each task
    ''' to FnExeCuteServerTasks, and the returned string is not used.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim intCnt As Integer
            Dim ArrStr As String()
            ArrStr = Split(Value, "|")
            For intCnt = 0 To ArrStr.Length - 1
                If (FnName <> "") Then
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & ArrStr(intCnt) & "');"
                Else
                    FnExeCuteServerTasks(ArrStr(intCnt))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads evTaskName from the dataset after a back-end reply and keeps it in ViewState. If the
    ''' value is not empty, it registers a startup script that calls the client-side task runner
    ''' once per task, runs the same tasks on the server, and then calls AsgnEntColintoStorage.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips both the script and the server dispatch, so FnSplitTaskGrp
            ' never sees an empty string from this method.
            If (ViewState("ScrTaskName") <> "") Then
                Dim strTmp As String
                strTmp = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript ignores a second script under a key already used in the
                ' same response, so IsFromPB picks a separate key and both scripts can be emitted
                ' on one request.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strTmp)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strTmp)
                End If
                ' The server-side pass runs after the script is registered, using the same
                ' pipe-separated list.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns a fixed XML document with one Table element per page control, pairing the control's
    ''' name with its display caption. Controls with no visible label have an empty PageCtlCaption
    ''' element, and the PGCaption entry holds the page title. The result does not depend on page
    ''' state.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>" & _
            "  <Table>" & _
            "    <PageCtlName>AcctID</PageCtlName>" & _
            "    <PageCtlCaption>Account ID</PageCtlCaption>" & _
            "  </Table>" & _
            "  <Table>" & _
            "    <PageCtlName>DAcctID1</PageCtlName>" & _
            "    <PageCtlCaption>Account Name</PageCtlCaption>" & _
            "  </Table> " & _
            "<Table>" & _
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
            "  <Table>" & _
            "    <PageCtlName>StCode</PageCtlName>" & _
            "    <PageCtlCaption>State Code</PageCtlCaption>" & _
            "  </Table>" & _
            "<Table>" & _
            "    <PageCtlName>GSTNo</PageCtlName>" & _
            "    <PageCtlCaption>GST Code</PageCtlCaption>" & _
            "  </Table> " & _
            "<Table>" & _
            "    <PageCtlName>GST</PageCtlName>" & _
            "    <PageCtlCaption>GST </PageCtlCaption>" & _
            "  </Table>" & _
            "</DETAIL>"

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Takes each task name from FnSplitTaskGrp's server pass and matches it against the case
    ''' labels; a name that matches none of them is ignored without an error.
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
