' Keeps this page's field values in the dsFlds DataSet, whose named tables hold one working row
' each, and moves that data to and from the server through objOMan as XML. FnClearDataset resets
' those rows, and FnShowNonKeyFlds switches input between key and non-key controls. The execute,
' print, UI-event and page-init paths share one pipeline: copy controls into dsFlds, stamp
' evDateTime, send the XML with blnAllowOverride, take the returned message and result, then run
' FnExecuteTask. FnExecuteTask reads evTaskName, emits one client script call per task and
' dispatches each task again on the server.
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page
    '------------------------------------------------------------------------
    ''' <Description>
    ''' THK ID                              : RJD_FCR_FC1_09
    ''' Description                         : Get Set Storage Values  when page unload
    ''' Returns (Variant)                   : No Return
    ''' Parameters Set ByRef/ByVal  (Flg)   :          
    ''' </Description>
    '------------------------------------------------------------------------

#Region "STORAGE / CLEAR DATASET "

    ''' <summary>
    ''' Does nothing when SetXml is False; when True it copies a single stored value into the Hdnxml
    ''' hidden field.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                ' Reads only the first row, so TableName must name an existing table with at least
                ' one row and CtlName an existing column, or the exception propagates; e.g.
                ' ("TranDet_GrdXml", "TBLCONTROL", True) puts the stored grid XML into Hdnxml.
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0).Item(CtlName))
            End If
        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its stack trace intact, as in every
            ' handler of this class.
            Throw
        End Try

    End Function
    ''' <Description>   
    ''' Function for Clearing dataset
    ''' </Description>
    Public Function FnClearDataset()
        Try

            Dim drControl As DataRow
            Dim drOmTask As DataRow
            Dim drINTtMiscTxnDet As DataRow
            Dim drINTtMiscTxnHdr As DataRow
            Dim drControldef As DataRow

            ' Each table is given a row when it is empty, so the Rows(0) access below cannot fail
            ' on a fresh dataset.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drControl = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drControl)
            End If
            ' Text columns are blanked with "" and the count and amount columns set to 0, leaving
            ' any other columns of the row as they were.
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
            ' The header table gets the same treatment: ensure one row, then blank the listed
            ' columns of its first row only.
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drINTtMiscTxnHdr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drINTtMiscTxnHdr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)

                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("preadvpay") = ""
                .Item("EMICHG") = ""
            End With
            ' Only the first detail row is reset; any further rows in INT_tMiscTxnDet are kept.
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drINTtMiscTxnDet = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drINTtMiscTxnDet)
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
                drControldef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControldef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With


            ' TBLOMTASK only gets a row ensured here; clearing its values is handed to
            ' ProcClearOMTaskDS with the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOmTask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOmTask)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region
    ''' <Description>  
    ''' THK ID: SSN_FCR_FC1_09
    ''' Set and Call functions  to enabling Control and setting Focus
    ''' </Description>

    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page every parent-form control group is disabled whatever the flag;
            ' otherwise the parent's non-key groups follow ShwNonKeyflds and its key groups take
            ' the opposite.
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
            ' The page's own controls are set the same way, so key and non-key groups are never
            ' enabled together.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Focus goes to the first non-key control when non-key fields are shown, else to the
            ' first key control; passing IsSetFocus False leaves focus alone.
            If IsSetFocus Then
                If (ShwNonKeyflds) Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            ' Both branches do the same thing: focus lands on TXTFASTxnID only when that control
            ' is enabled.
            If IsChildPage Then
                If TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If
            Else
                If TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnExecuteValues()
        Try
            Dim strdetxml() As String
            ' Control values must be copied into dsFlds before serialising, or the server would
            ' get stale data.
            FnAssignToDataset()
            ' evDateTime is the current date in Global_asax.DateFormat, two spaces, then
            ' TimeOfDay.ToString.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' FnSetToDB returns a string array: element 0 becomes this function's result and
            ' element 1 holds the returned XML.
            strdetxml = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The returned XML is handed to FuncGetXMLString with dsFlds and ColnEntVar before
            ' FnExecuteTask runs, since that call reads evTaskName from the column values.
            objXmlMsg.FuncGetXMLString(strdetxml(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strdetxml(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function
    Public Function FnPrintValues()
        Try
            Dim strdetxml() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same pipeline and call as FnExecuteValues; only the function name differs.
            strdetxml = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strdetxml(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strdetxml(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function


    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strdetxml() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' The control name and event name go to the server along with the dataset XML, so it
            ' can tell which UI event fired.
            strdetxml = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strdetxml(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strdetxml(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function
    Public Function FnPageInitFuncs() As String
        Try
            Dim strdetxml() As String
            ' Unlike the other server calls there is no FnAssignToDataset here, so dsFlds is sent
            ' as it stands.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strdetxml = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strdetxml(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strdetxml(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' With a function name it builds client script text; with an empty name it runs each task on
    ''' the server and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim i As Integer
        Dim UB As Integer
        Dim ArrVal() As String
        Try
            ' E.g. Value "A|B" with FnName "FnExecuteTasks" yields
            ' "FnExecuteTasks('A');FnExecuteTasks('B');"; a value with no "|" yields one call.
            ArrVal = Split(Value, "|")
            UB = ArrVal.Length - 1
            For i = 0 To UB
                If FnName <> "" Then
                    FnSplitTaskGrp += FnName & "('" & ArrVal(i) & "');"
                Else
                    FnExeCuteServerTasks(ArrVal(i))
                End If
            Next
            Return FnSplitTaskGrp
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim strscript As String
        Try
            ' The task name is kept in ViewState so it survives to the next postback.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task name skips both the script and the server dispatch.
            If ViewState("ScrTaskName") <> "" Then
                strscript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' Separate keys for the postback and default cases let both blocks register in one
                ' request, since a startup script is registered only once per key.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", strscript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strscript)
                End If
                ' The same task list is then run on the server, piece by piece, through
                ' FnExeCuteServerTasks.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Column values are saved back to storage only after tasks have run, so their
                ' effects are kept.
                AsgnEntColintoStorage()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnXMLforCaption() As String
        Try

            ' Returns a fixed XML list that pairs each page control name with its display caption;
            ' entries with an empty element have no caption, and PGCaption holds the page title.
            Return ("<DETAIL>" & _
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
        "<Table>" & _
  "    <PageCtlName>preadvpay</PageCtlName>" & _
  "    <PageCtlCaption>preadvpay</PageCtlCaption>" & _
  "  </Table>" & _
        "<Table>" & _
  "    <PageCtlName>EMICHG</PageCtlName>" & _
  "    <PageCtlCaption>EMICHG</PageCtlCaption>" & _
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
  "</DETAIL>")

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp.
    ''' </summary>
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            ' None of the listed cases runs any statement, and a name not listed falls through, so
            ' any call returns with no effect.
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
