' Drives a miscellaneous-transaction entry page by sending its dataset to a server-side object and
' loading the answer back. Each round trip follows the same steps: page init, execute, print or UI
' event. It stamps evDateTime, serializes ColnEntVar and dsFlds to XML through objXmlMsg, and
' passes that XML to an objOMan method. The returned XML is then loaded back into dsFlds, and
' FnExecuteTask runs. FnExecuteTask reads the evTaskName column, turns its pipe-separated names
' into client-side FnExecuteTasks calls, and also hands each name to the server-side task switch.
' FnClearDataset gives the page's tables a blank row 0, and FnShowNonKeyFlds swaps which controls
' are editable and moves focus.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports WELNONOFRW.FRW
Imports WELNONO.BaseClasses
Imports TTSelector.Selector

Imports WELNONO.FAS
Imports WELNONOFRW.FRW.TTXMLMessage

Namespace WELNONO
Partial Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Ensures each of the five tables has a row 0, so later code that reads Rows(0) does not hit
    ''' an empty table. It then resets that row: text fields become empty strings, while the grid
    ''' record count and the debit and credit amounts become 0. TBLOMTASK only gets its row created
    ''' here; its values are left to ProcClearOMTaskDS, which receives the whole dataset.
    ''' </summary>
    Function FnClearDataset() As Object
        Try
            Dim dr As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            ' Only row 0 is reset; any further rows already in the table are left as they are.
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
                dr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            ' A bare Throw rethrows with the original stack trace, so callers see where the
            ' failure began; the other methods here rethrow the same way.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the form between key entry and non-key editing. With ShwNonKeyflds True, the normal
    ''' and sub controls are enabled and the key and sub-key controls disabled; False reverses that.
    ''' After the call, the two groups on this page are always in opposite states.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        Try
            ' On a child page, every parent form control group, key and non-key alike, is disabled
            ' whatever the flag; only a standalone page mirrors the flag onto the parent.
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

            ' Focus is set after enabling because FnFocusToFirstKCtl checks Enabled. Moving this
            ' ahead of the enable calls would leave focus unset when switching into key mode.
            If IsSetFocus Then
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
    ''' Gives focus to TXTFASTxnID only when that box is enabled, whether or not the page is a child
    ''' page.
    ''' </summary>
    Function FnFocusToFirstKCtl() As Object
        Try
            If IsChildPage Then
                If (Me.TXTFASTxnID.Enabled) Then
                    SetFocus("TXTFASTxnID")
                End If
            Else
                If (Me.TXTFASTxnID.Enabled) Then
                    SetFocus("TXTFASTxnID")
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnAssignToDataset copies control values into dsFlds first, so the XML sent carries the
    ''' latest input. The reply array must hold at least two entries: Rtn(1) is XML merged back into
    ''' dsFlds and Rtn(0) becomes the return value.
    ''' </summary>
    Function FnExecuteValues() As Object
        Try
            FnAssignToDataset()
            ' The stamp is the application date format, two spaces, then the time of day. It is
            ' written just before serializing, so it records the moment of this request.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Rtn As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Rtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = Rtn(0)
            ' Runs only after the returned XML is loaded, so evTaskName holds the tasks named in
            ' this reply rather than those from an earlier call.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same round trip as FnExecuteValues, calling FnSetToDB with the same arguments and applying
    ''' the reply the same way.
    ''' </summary>
    Function FnPrintValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Rtn As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Rtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = Rtn(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reports a control event: CtlName and EventName travel with the XML to FnCallFrmUIEvent. The
    ''' reply dataset and any task list are then applied exactly as in the execute path.
    ''' </summary>
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Rtn As String() = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Rtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = Rtn(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this one does not call FnAssignToDataset. The XML therefore
    ''' carries dsFlds as it already stands rather than fresh control values.
    ''' </summary>
    Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Rtn As String() = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Rtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = Rtn(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Walks a pipe-separated task list in one of two modes. With FnName set, it builds a script
    ''' string: Value "CreditTxn|HideKeyFlds" with FnName "FnExecuteTasks" gives
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With FnName empty, it builds
    ''' nothing, passes each name to FnExeCuteServerTasks in list order, and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim I As Integer
            Dim intCount As Integer
            Dim StrChkTaskGrp As String() = Split(Value, "|")
            intCount = StrChkTaskGrp.Length - 1
            For I = 0 To intCount
                If FnName <> "" Then
                    FnSplitTaskGrp &= FnName & "('" & StrChkTaskGrp(I) & "');"
                Else
                    FnExeCuteServerTasks(StrChkTaskGrp(I))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Acts on the evTaskName column set by the latest round trip. The list is kept in ViewState,
    ''' so it survives into the next postback.
    ''' </summary>
    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty list registers no script and skips both the server-side task pass and
            ' AsgnEntColintoStorage.
            If ViewState("ScrTaskName") <> "" Then
                Dim ScriptStr As String
                ScriptStr = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' ASP.NET keeps only the first startup script registered under a given key. The
                ' second key therefore lets a call with IsFromPB True add its script even if one
                ' under ExecuteTask is already registered.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", ScriptStr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ScriptStr)
                End If
                ' The same list is walked a second time with no function name to run the
                ' server-side task switch. That switch runs now, during this request, while the
                ' registered script runs later once the page reaches the browser.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML list that maps each page control name to its caption, with one Table
    ''' element per control in alphabetical order of name. An empty PageCtlCaption element marks a
    ''' control with no caption text.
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
            "</DETAIL>"

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp, in list order. The names it checks for
    ''' are CreditTxn, DebitTxn and HideKeyFlds, and any other name falls through the Select without
    ''' a match.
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
