' Code-behind for a page that adds a miscellaneous transaction. It enables or disables key and
' non-key input controls, resets the bound dataset dsFlds to one blank row per table, and stamps
' the current time on it. It then sends dsFlds as XML through objOMan on save, print, UI events
' and page init, and reads the returned XML back into dsFlds. After each of these calls,
' FnExecuteTask reads evTaskName, turns its pipe-separated task names into client script calls and
' server task dispatches, and then stores the entity collection. A separate routine renames an
' uploaded attachment after the branch, business date and transaction ID, moving it only when both
' paths stay inside the configured attachment folder.
Imports WELNONO.FAS.OM
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

#Region "Page Level declarations"
    'Object of XML Manipulation DLL

#End Region

#Region "Procedures in Code File"

    ''' <summary>
    ''' Toggles the transaction-ID lookup box, pairing the Disabled flag with a matching CSS class.
    ''' Removing Class first leaves the element with only "find" or "finddisabled".
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTFASTxnID.Disabled = Not (Enabled)
            TTFTXTFASTxnID.Attributes.Remove("Class")
            If Enabled = True Then
                TTFTXTFASTxnID.Attributes.Add("Class", "find")
            Else
                TTFTXTFASTxnID.Attributes.Add("Class", "finddisabled")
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
    ''' Toggles the branch, product, account and GL-head lookup boxes together, using the same
    ''' disable-plus-class pattern as FnEnableSubKeyCtls.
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

    ''' <summary>
    ''' Only the SetXml=True case does anything. It copies column CtlName of row 0 of table
    ''' TableName into the hidden field Hdnxml, so an empty table or an unknown name raises an error
    ''' that is rethrown.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0).Item(CtlName), String)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the form's data to blanks. Each table first gets a row 0 if it has none, so the later
    ''' Rows(0) access cannot fail on an empty table. The tables themselves must already exist in
    ''' dsFlds. Text columns become "" and the count and amount columns become 0.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim drCurrentRow As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drCurrentRow)
            End If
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
                Dim drFrmHoldingQualif As DataRow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drFrmHoldingQualif)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("Attach") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                Dim drFrmKYCQualif As DataRow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drFrmKYCQualif)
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
                Dim drFrmOtherDetails As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFrmOtherDetails)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            ' TBLOMTASK only gets its row created here; ProcClearOMTaskDS resets its contents.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim drOperation As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOperation)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the page between key entry (ShwNonKeyflds=False: only the transaction ID is
    ''' editable) and detail entry (True: key controls locked, detail controls open). On a child
    ''' page, every parent-form control is disabled whatever the mode.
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
                FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            ' Focus moves to the first control of whichever group was just enabled, unless the
            ' caller passes IsSetFocus=False.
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

    ''' <summary>
    ''' Both branches act alike: focus goes to TXTFASTxnID only when it is enabled, whether or not
    ''' this is a child page.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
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

    ''' <summary>
    ''' Save path. Controls are copied into dsFlds and timestamped, then serialised to XML and
    ''' passed to FnSetToDB. Element 1 of the reply is parsed back into dsFlds. Element 0 is the
    ''' return value. FnExecuteTask runs last so it sees the evTaskName value that came back.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()

            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day; the False argument is passed through unchanged.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRtnMsg() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString((StrRtnMsg(1)), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows exactly the same sequence as FnExecuteValues, including the FnSetToDB call.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRtnMsg() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString((StrRtnMsg(1)), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPrintValues = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip as FnExecuteValues, but goes through FnCallFrmUIEvent with the name of the
    ''' control and event that fired.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRtnMsg() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)

            objXmlMsg.FuncGetXMLString((StrRtnMsg(1)), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnUIEventRtnFuncs = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this does not call FnAssignToDataset first, so dsFlds goes out
    ''' as it already stands.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRtnMsg() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString((StrRtnMsg(1)), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits Value on "|". With a FnName it returns one script call per task; for example "A|B"
    ''' with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName
    ''' it passes each task to FnExeCuteServerTasks and returns Nothing, since the string is never
    ''' assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String 'Get/Execute the corresponding Server Task
        Try
            Dim arrStrTask() As String = Split(Value, "|")
            Dim StrPageUpdTxt As String
            Dim ArrCnt As Integer = arrStrTask.Length - 1
            For i As Integer = 0 To ArrCnt
                If FnName <> "" Then
                    'Get the Function Name in arrStrTask(i)
                    StrPageUpdTxt = StrPageUpdTxt & FnName & "(" & "'" & arrStrTask(i) & "'" & ");"
                Else
                    'Execute corresponding Server Function
                    FnExeCuteServerTasks(arrStrTask(i))
                End If
            Next
            Return StrPageUpdTxt
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs once after every server round trip. It returns no value, and does nothing when
    ''' evTaskName is empty.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName") 'PB Client Task to be Executed 
            ' The value is kept in ViewState, so the task list read here stays available to later
            ' requests.
            If ViewState("ScrTaskName") <> "" Then
                Dim pageUpdScript As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "FnExecuteTasks") & "</SCRIPT>"
                ' The two script keys differ, so a postback-origin call and a normal call in the
                ' same request each register their own block. A repeated key is registered only
                ' once.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", pageUpdScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", pageUpdScript)
                End If

                'to get the Server Task and Execute 
                FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "")
                'To Store the Entities collection into View State.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns a fixed XML table that maps each page control name to its display caption. Entries
    ''' with an empty PageCtlCaption have no visible label, and PGCaption holds the page title.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>Attach</PageCtlName>    <PageCtlCaption />  </Table> <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"

        Catch
            Throw
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Receives each task name from FnSplitTaskGrp. No listed name currently runs any code, and
    ''' unknown names are ignored.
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
	''' Renames the attached file to BrID_BusnDt_FASTxnID plus the original extension, with "/" in
	''' the business date replaced by "-" so the date cannot add folder levels. For example, BrID
	''' "B1", date "x/y/z" and ID "T9" with ".pdf" give "B1_x-y-z_T9.pdf".
	''' </summary>
	Sub fnrenamefile()
		Dim fi As System.IO.FileInfo
		Dim str As String = lblfilename.Text
		fi = New System.IO.FileInfo(str)
		' The extension and old path are taken from lblfilename before it is overwritten below, so
		' this order must stay.
		Dim strExtension As String = fi.Extension


		Dim path As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
		Dim baseDir As String = Server.MapPath(path)
		Dim oldname As String = Server.MapPath(path & lblfilename.Text)
		Dim newfilename As String = Server.MapPath(path & TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strExtension)
		' The label is updated even when the move below is skipped.
		lblfilename.Text = TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strExtension
		' The move happens only when both resolved paths sit under the attachment folder and the
		' old file exists.
		If FnIsInFolder(baseDir, oldname) AndAlso FnIsInFolder(baseDir, newfilename) AndAlso System.IO.File.Exists(oldname) = True Then
			System.IO.File.Move(oldname, newfilename)
		End If


	End Sub

	''' <summary>
	''' Resolves both paths to full form and checks for a case-insensitive prefix match. The base
	''' path is trimmed of trailing separators and exactly one is added back, so a base of "...\att"
	''' becomes "...\att\" and does not match "...\attach2\f".
	''' </summary>
	Private Function FnIsInFolder(ByVal baseDir As String, ByVal fullPath As String) As Boolean
		Dim root As String = System.IO.Path.GetFullPath(baseDir).TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
		Return System.IO.Path.GetFullPath(fullPath).StartsWith(root, StringComparison.OrdinalIgnoreCase)
	End Function

End Class
End Namespace
