' Code-behind for a page that enters miscellaneous transactions. It switches the page between
' entering key fields (transaction ID, instrument details) and entering non-key fields (branch,
' product, account, GL head), and it resets the shared dataset dsFlds to one blank row per table.
' It also round-trips dsFlds through objOMan as XML. Every round-trip follows the same order:
' FnAssignToDataset, stamp evDateTime, serialize with objXmlMsg, call objOMan, parse the reply
' back into ColnEntVar and dsFlds, then run FnExecuteTask. FnExecuteTask reads the returned
' evTaskName and keeps it in ViewState("ScrTaskName"). It then emits browser script for each task
' and also dispatches each task on the server.
Imports System.Data
Imports System.Web
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

#Region "Enable_DisableControls"
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            ' A bare Throw rethrows the caught exception with its stack trace intact, so every
            ' Catch in this class only passes errors on to the caller.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' FnShowNonKeyFlds calls this with Not ShwNonKeyflds, so these key controls are enabled
    ''' exactly when the non-key fields are not being shown. The function has no return type, so it
    ''' returns Nothing as Object.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTFASTxnID.Enabled = Enabled 'Transaction ID
            LBLBusnDt.Enabled = Enabled 'Business Date
            CBOInstrTypCd.Enabled = Enabled 'Inst
            CBOPreAdvpay.Enabled = Enabled 'Prepayment or Advancepayment
            TTNInstrNo.Enabled = Enabled
            TTCInstrAmt.Enabled = Enabled 'InstrAmt
            TTDInstrDt.Enabled = Enabled 'InstrDt


            TXTDrawnBnk.Enabled = Enabled 'DrawnBnk
            TXTDrawnBr.Enabled = Enabled 'DrawnBr

            TTNChequeNo.Enabled = Enabled 'ChequeNo

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' These find controls are toggled through Disabled, the inverse of the flag. They follow the
    ''' key-field state, because FnShowNonKeyFlds passes Not ShwNonKeyflds here.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            'Transaction ID

            TTFTXTFASTxnID.Disabled = Not (Enabled)
            TTFTXTDrawnBr.Disabled = Not (Enabled)
            TTFTXTDrawnBnk.Disabled = Not (Enabled)

            ' The Class attribute is removed before it is added back, so each call starts from no
            ' class and ends with exactly the one chosen below.
            TTFTXTFASTxnID.Attributes.Remove("Class")

            TTFTXTDrawnBr.Attributes.Remove("Class")

            TTFTXTDrawnBnk.Attributes.Remove("Class")

            ' For example, Enabled = False gives Disabled = True and class "finddisabled", while
            ' True gives Disabled = False and class "find".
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
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This uses the same remove-then-add pattern for the branch, product, account and GL head find
    ''' controls. Here the flag is ShwNonKeyflds itself, so this set is always in the opposite state
    ''' to the sub-key set above.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

            TTFTXTBrID.Disabled = Not (Enabled)
            TTFTXTPrdID.Disabled = Not (Enabled)
            TTFTXTAcctID.Disabled = Not (Enabled)
            TTFTXTGlHeadID.Disabled = Not (Enabled)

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

#End Region
    ''' <summary>
    ''' Only the SetXml = True path does anything: it copies column CtlName of row 0 of TableName
    ''' into Hdnxml as a string. Rows(0) throws IndexOutOfRangeException on an empty table, and CStr
    ''' throws InvalidCastException on DBNull. FnClearDataset makes sure row 0 exists.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0).Item(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' For each of the five tables, this makes sure row 0 exists and then blanks its known columns:
    ''' text columns become "" and counts or amounts become 0. Rows after row 0 are left as they
    ''' are.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim drCtrl As DataRow
            Dim drCHdr As DataRow
            Dim drCDet As DataRow
            Dim drOmTask As DataRow
            Dim drCtrlDef As DataRow
            ' A blank row is added only when the table is empty, so that the Rows(0) access below
            ' cannot fail.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drCtrl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCtrl)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The grid record count and the debit and credit totals restart at 0 rather than
                ' "", which fits numeric columns.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drCHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drCHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("InstrTyp") = ""
                .Item("preadvpay") = ""
                ' Instrument number, amount and cheque number are numeric, so they reset to 0,
                ' unlike the other header fields.
                .Item("InstrNo") = 0
                .Item("InstrAmt") = 0
                .Item("InstrDt") = ""
                .Item("DrawnBnk") = ""
                .Item("DrawnBr") = ""
                .Item("ChequeNo") = 0



            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drCDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drCDet)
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
                .Item("EMICHG") = ""

            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drCtrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""

            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOmTask = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOmTask)
            End If
            ' The TBLOMTASK row gets no values here; resetting it is left to ProcClearOMTaskDS,
            ' which receives the whole dataset.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' On a child page, all four parent-form toggles are forced off whatever the flag is.
    ''' Otherwise, the parent non-key sets follow the flag and the parent key sets get its inverse.
    ''' The controls on this page always follow the flag for non-key sets and its inverse for key
    ''' sets. For example, ShwNonKeyflds = True enables the branch, product, account and GL finds,
    ''' disables the transaction ID and instrument fields, and focuses via FnFocusToFirstCtl.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If (IsChildPage = True) Then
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
            ' Focus moves only when IsSetFocus is True, which is the default. Callers pass False
            ' to toggle the controls without moving the cursor.
            If IsSetFocus = True Then
                If (ShwNonKeyflds = True) Then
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
    ''' Both branches do the same thing: focus goes to TXTFASTxnID only while it is enabled. When
    ''' the key controls are disabled, focus is left unchanged.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try

            'set the focus
            If (IsChildPage = True) Then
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
    Public Function FnExecuteValues()
        Try
            Dim ReturnValue As String()
            ' The form values must be written into dsFlds first, because the XML sent below is
            ' built from that dataset.
            FnAssignToDataset()

            ' The value is the date in Global_asax.DateFormat, then two spaces, then TimeSpan
            ' text. For example, a time of 14:05:09.5 gives "14:05:09.5000000" after the spaces.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' The reply array is read at index 0 for this function's result and at index 1 for the
            ' returned XML, so it must hold at least two elements.
            ReturnValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is parsed back into ColnEntVar and dsFlds, so evTaskName and every later
            ' read see the values the server returned.
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = ReturnValue(0)
            ' FnExecuteTask runs only after the dataset is refreshed, because it reads evTaskName
            ' from the reply.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Printing runs the same sequence and the same FnSetToDB call as FnExecuteValues.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Dim ReturnValue As String()
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ReturnValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = ReturnValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This is the same round-trip, but it also passes the control and event names to
    ''' FnCallFrmUIEvent, which returns the result string and the updated XML.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try

            Dim ReturnValue As String()
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ReturnValue = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = ReturnValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The round-trip goes through FnInitPage, so tasks returned at page start run through
    ''' FnExecuteTask like any others.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim ReturnValue As String()
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ReturnValue = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = ReturnValue(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The task names are split on "|". With a function name, the result is script text: "A|B" with
    ''' "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With "", each name is run
    ''' on the server instead, and Nothing is returned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim strTaskArray As String()
            Dim intTaskCount As Integer
            Dim srtFinalScript As String
            Dim i As Integer
            strTaskArray = Split(Value, "|")
            ' The upper bound is Length - 1 because the loop is inclusive, so each split piece is
            ' visited once, including empty ones.
            intTaskCount = strTaskArray.Length - 1

            For i = 0 To intTaskCount
                If FnName <> "" Then
                    ' srtFinalScript starts as Nothing, which VB concatenation treats as an empty
                    ' string.
                    srtFinalScript += FnName & "('" & strTaskArray(i) & "');"
                Else
                    FnExeCuteServerTasks(strTaskArray(i))
                End If

            Next
            FnSplitTaskGrp = srtFinalScript

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' evTaskName from the latest reply is kept in ViewState, and the work below runs only when at
    ''' least one task name is present.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        'Purpose: Calls/Executes the Tasks returned by the OM
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' In VB, Nothing compares equal to "", so an empty or absent task value skips both the
            ' client and the server dispatch.
            If ViewState("ScrTaskName") <> "" Then
                Dim sScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                ' A startup script is added once per key, so separate keys let a postback-driven
                ' registration and an ordinary one both take effect in the same request.
                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", sScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", sScript)

                End If
                ' This second pass over the same list runs each task on the server; its return
                ' value is not used.
                FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "")
                'Assign the Collection Values to storage Dataset
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The returned XML maps each page control name to its caption, and PGCaption holds the page
    ''' title. Entries with an empty PageCtlCaption get no caption text.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            'This function returns the Button Captions for the User control
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table><Table>    <PageCtlName>preadvpay</PageCtlName>    <PageCtlCaption>Prepayment or Advancepayment</PageCtlCaption>  </Table> <Table>    <PageCtlName>EMICHG</PageCtlName>    <PageCtlCaption>EMICHG</PageCtlCaption>  </Table> <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table>  </DETAIL>"
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Each task name split out by FnSplitTaskGrp arrives here; CreditTxn, DebitTxn and HideKeyFlds
    ''' each match a case, and any other name matches none.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            'Purpose: To Execute the Task at the server itself
            Select Case TaskName
                Case "CreditTxn"
                Case "DebitTxn"
                Case "HideKeyFlds"
            End Select
        Catch
            Throw
        End Try
    End Function

    Protected Sub TXTAcctID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
