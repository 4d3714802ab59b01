' Code-behind for a transaction-entry web page: it switches groups of input and lookup controls on
' or off, resets the shared dataset dsFlds, and swaps that dataset with a server object as XML.
' Each server round trip (page init, UI event, execute, print) stamps evDateTime, serializes
' dsFlds through objXmlMsg, hands it to objOMan, merges the returned XML back into dsFlds and only
' then calls FnExecuteTask. FnExecuteTask turns the pipe-separated evTaskName value into client
' script calls and also walks the same list on the server. An attached file can be renamed after
' branch, business date and transaction ID, inside the configured attachment folder only.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Configuration
Imports TTDateWeb.TTControl
Imports System.Web.UI
Imports TTtext.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Enables or disables the key fields that identify a transaction, the business date label
    ''' among them. FnShowNonKeyFlds calls it with the opposite of the non-key flag, so key and
    ''' non-key fields are never usable at the same time. Declared without a return type, it returns
    ''' Nothing.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            '['Development Zone]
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
            ' A bare Throw rethrows the caught exception with its original stack trace, so callers
            ' see where it started; the other methods use the same pattern.
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            ' These TTF controls expose Disabled rather than Enabled, so the flag is inverted:
            ' passing True clears Disabled.
            TTFTXTFASTxnID.Disabled = Not Enabled
            TTFTXTDrawnBr.Disabled = Not Enabled
            TTFTXTDrawnBnk.Disabled = Not Enabled

            ' The class attribute is removed first, so the branch below leaves exactly the one
            ' class value this method chooses.
            TTFTXTFASTxnID.Attributes.Remove("Class")
            TTFTXTDrawnBr.Attributes.Remove("Class")
            TTFTXTDrawnBnk.Attributes.Remove("Class")

            If Enabled = True Then

                ' While these controls are usable they get the "find" CSS class; otherwise they
                ' get "finddisabled", so their look follows the Disabled flag set above.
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
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

            ' Same scheme as FnEnableSubKeyCtls, but for the branch, product, account and GL head
            ' controls, which go with the non-key fields rather than the key fields.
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
    ''' Only the set path does anything: with SetXml True, row 0 of the named table must exist and
    ''' have the column CtlName, and that value is copied into the hidden field Hdnxml. With SetXml
    ''' False nothing happens. A missing table or row raises an exception that is rethrown.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)

        'Function to add a particular 'xml' value to the xml structure stored in the
        'page control, or to read a particular 'xml' value from the xml structure stored in the page control
        Try
            If SetXml Then
                ' Reads only row 0, which FnClearDataset guarantees exists for the tables it
                ' handles.
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Brings every working table to exactly the state the page expects: each table gets a row 0 if
    ''' it has none, and that row's columns are reset. Text columns become "" and count or amount
    ''' columns become 0. Rows after row 0 are left as they are. Each table and column named here
    ''' must already exist in dsFlds, or the exception is rethrown.
    ''' </summary>
    Public Function FnClearDataset()

        Try

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dr As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' Numeric fields (grid record count, debit and credit totals) are reset to 0, not
                ' "", so later arithmetic on them does not fail on an empty string.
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
                .Item("Attach") = ""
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
            ' TBLOMTASK only has its row 0 ensured here; resetting its columns is left to
            ' ProcClearOMTaskDS.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets up the page for one of two modes. ShwNonKeyflds True opens the detail fields and locks
    ''' the key fields; False does the opposite. On a child page every parent-frame control group is
    ''' locked whatever the mode; otherwise the parent frame follows the same split. IsSetFocus
    ''' False leaves focus unchanged.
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
            ' The page's own controls always follow the mode, whether or not this is a child page;
            ' key groups get the inverted flag.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            If IsSetFocus = True Then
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

    ''' <summary>
    ''' Focus moves only when TXTFASTxnID is enabled; after FnShowNonKeyFlds(False) it is, because
    ''' FnEnableKeyCtls(True) ran just before. Both branches do the same thing.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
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
    ''' Send path for the execute action: FnAssignToDataset runs first, so dsFlds holds the values
    ''' now on the page before it is serialized. The reply array holds a status or message string in
    ''' element 0, which is returned, and XML in element 1, which is merged back into dsFlds and
    ''' ColnEntVar.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Dim strOMSG() As String

            FnAssignToDataset()
            ' The timestamp is the date formatted with Global_asax.DateFormat, two spaces, then
            ' TimeOfDay text, e.g. the date followed by "  14:03:27.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strOMSG = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMSG(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = strOMSG(0)
            ' Runs last, after the reply has been merged, so the task list it reads comes from
            ' this round trip.
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnExecuteValues, also going through objOMan.FnSetToDB; only the name of the
    ''' result it returns differs.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Dim strOMSG() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strOMSG = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMSG(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = strOMSG(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Passes the control and event names with the dataset to objOMan.FnCallFrmUIEvent; the rest of
    ''' the round trip matches FnExecuteValues.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim strOMSG() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strOMSG = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMSG(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = strOMSG(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this one skips FnAssignToDataset, so dsFlds is sent as it
    ''' stands rather than refreshed from the page controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim strOMSG() As String

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strOMSG = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOMSG(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = strOMSG(0)
            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|". With a FnName it builds one call per piece, e.g.
    ''' "CreditTxn|HideKeyFlds" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('CreditTxn');FnExecuteTasks('HideKeyFlds');". With an empty FnName it builds
    ''' nothing and returns an empty result, handing each piece to FnExeCuteServerTasks instead.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim strTaskLst As String
        Try
            Dim iPos As Integer

            Dim strArr() As String
            strArr = Split(Value, "|")

            For iPos = 0 To strArr.Length - 1
                If FnName <> "" Then
                    ' Each piece is placed inside single quotes as it is, so the client call gets
                    ' the task name as a string literal.
                    strTaskLst = strTaskLst & FnName & "('" & strArr(iPos) & "');"
                Else
                    FnExeCuteServerTasks(strArr(iPos))
                End If
            Next
            Return strTaskLst
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves evTaskName in ViewState, then, when it is not empty, emits the client script and runs
    ''' the same tasks on the server. IsFromPB only picks the startup-script key.
    ''' RegisterStartupScript ignores a second script under a key already registered in the request,
    ''' so the two keys let both kinds of call emit script once each.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim strTaskScript As String
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")

            If ViewState("ScrTaskName") <> "" Then
                strTaskScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                If IsFromPB = False Then
                    RegisterStartupScript("ExecuteTask", strTaskScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strTaskScript)
                End If
                ' Second pass over the same task list, with an empty function name, so each task
                ' also reaches the server-side dispatcher.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()

            End If

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns a fixed XML block mapping each page control name to its display caption; a
    ''' self-closed PageCtlCaption means that control has no caption. PGCaption holds the page
    ''' title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Dim StrCaption As String
            StrCaption = ""
            StrCaption = "<DETAIL>" & _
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
            Return StrCaption
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp; a name not listed in the Select Case
    ''' falls through without effect.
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

    ''' <summary>
    ''' Renames the uploaded attachment to branch_date_transaction plus the original extension.
    ''' Slashes in the business date become hyphens, so the date adds no path separators to the
    ''' name. The label takes the new name whether or not the file is moved.
    ''' </summary>
    Public Sub fnrenamefile()
        Dim strfilepath, strFileName, strExtn As String
        strfilepath = lblfilename.Text
        Dim fi As FileInfo = New FileInfo(strfilepath)
        strExtn = fi.Extension
        ' The attachment folder comes from the first value of the OfficeNoteAttach app setting and
        ' is resolved to a full physical path, which both checks below compare against.
        Dim AttachDirectory As String = ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
        Dim strAttachRoot As String = Path.GetFullPath(Server.MapPath(AttachDirectory))
        strfilepath = Server.MapPath(AttachDirectory + lblfilename.Text)
        strFileName = Server.MapPath(AttachDirectory & TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strExtn)
        lblfilename.Text = TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strExtn
        ' The move happens only if the source exists and both source and target resolve inside the
        ' attachment folder; File.Move throws if the target already exists.
        If File.Exists(strfilepath) AndAlso FnIsInFolder(strAttachRoot, strfilepath) AndAlso FnIsInFolder(strAttachRoot, strFileName) Then
            File.Move(strfilepath, strFileName)
        End If
    End Sub

    ''' <summary>
    ''' Appends a trailing separator before the prefix test, so a sibling folder sharing the prefix
    ''' does not match: with base C:\a\Attach, C:\a\Attach2\x.pdf fails and C:\a\Attach\x.pdf
    ''' passes. GetFullPath resolves ".." parts before the comparison, which ignores case.
    ''' </summary>
    Private Function FnIsInFolder(ByVal BaseDir As String, ByVal FilePath As String) As Boolean
        Dim strBase As String = BaseDir
        If Not strBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            strBase = strBase & Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(FilePath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
End Namespace
