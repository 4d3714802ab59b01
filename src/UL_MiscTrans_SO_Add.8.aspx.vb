' Code-behind for a miscellaneous-transaction web page that keeps its form state in the DataSet
' dsFlds, resets it, switches controls between key-entry and detail-entry modes, and sends the
' data out as XML. FnExecuteValues, FnPrintValues, FnUIEventRtnFuncs and FnPageInitFuncs each
' stamp evDateTime, serialize dsFlds to XML and pass it to an objOMan method. Each loads the
' reply's second element back into dsFlds, returns its first element, and then calls
' FnExecuteTask. FnExecuteTask reads the pipe-separated names in evTaskName and emits browser
' script calls for them through FnSplitTaskGrp. The file also supplies a fixed caption XML and
' renames an uploaded attachment, but only when both the old and new paths stay inside the
' attachment folder.
Imports OM = WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page

#Region "CommonVariableDefinitions for Header"

#End Region

    ''' <summary>
    ''' Puts the dataset back to blank defaults. For each of TBLCONTROL, INT_tMiscTxnHdr,
    ''' INT_tMiscTxnDet and TBLCONTROLDEF, a row is created when the table is empty, because the
    ''' With Rows(0) block that follows would otherwise throw. Only row 0 is reset, so any extra
    ''' rows keep their values. TBLOMTASK gets the same guaranteed row, but its values are set by
    ''' ProcClearOMTaskDS and not here.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            '' Set Default values to Control
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then '' Creating a New Row if no Row Exists
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The count and amount columns are set to 0 rather than "", unlike the text
                ' fields.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then '' Creating a New Row if no Row Exists
                Dim dr As DataRow
                dr = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dr)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("Attach") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then '' Creating a New Row if no Row Exists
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
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then '' Creating a New Row if no Row Exists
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
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then '' Creating a New Row if no Row Exists
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dr)
            End If
            '' Set Default values to Control
            ProcClearOMTaskDS(dsFlds)
            '' End of ProcClearOMTaskDS
        Catch
            ' A bare Throw rethrows the same exception with its original stack trace, so callers
            ' see where it really failed; the same pattern is used in every Try block below.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Key controls and non-key controls are always set to opposite states. For example,
    ''' ShwNonKeyflds=True on a normal page enables the detail controls, disables the key controls
    ''' and focuses the first detail control. On a child page, every parent-form control is disabled
    ''' whatever the argument, while this page's own controls still follow it.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then '' Enabling/Disabling Controls for Child Window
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

            ' Pass IsSetFocus=False to change which controls are enabled without moving the
            ' cursor.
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
    ''' Both branches focus TXTFASTxnID, and only while it is enabled, so nothing gets focus when
    ''' the key field is locked.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then  '' Set Focus to First Unique Control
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
    ''' Order matters here. FnAssignToDataset copies the screen into dsFlds before serialization;
    ''' without it, stale values would be sent. The reply is merged back before FnExecuteTask runs,
    ''' so that task handling sees the updated data. The returned value is element 0 of the objOMan
    ''' reply.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' Produces the date in Global_asax.DateFormat, two spaces, then TimeSpan text, e.g.
            ' "<date>  14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOutput() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strOutput(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = strOutput(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same steps as FnExecuteValues, including the FnSetToDB call; only the function
    ''' name that carries the result differs.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOutput() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOutput(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strOutput(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Also passes the control name and event name, e.g. ("TxnType", "onchange"), so that
    ''' FnCallFrmUIEvent can act on that particular event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strOutput() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strOutput(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strOutput(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Does not call FnAssignToDataset, so dsFlds is sent as it already stands rather than as read
    ''' from the screen controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim stp As String() = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(stp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = stp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Has two modes. With FnName set, it builds script text, e.g. Value "A|B" with FnName
    ''' "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With FnName empty, it
    ''' passes each name to FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim AryTaskName() As String = Split(Value, "|")
            Dim loopto1 As Integer
            loopto1 = AryTaskName.Length - 1
            For introw As Integer = 0 To loopto1
                If FnName <> "" Then
                    FnSplitTaskGrp &= FnName & "('" & AryTaskName(introw) & "');"
                Else
                    FnExeCuteServerTasks(AryTaskName(introw))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies evTaskName into ViewState so the task list survives postback, then builds the script
    ''' from it.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Me.ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' An empty task list skips script registration, server tasks and AsgnEntColintoStorage
            ' entirely.
            If Me.ViewState("ScrTaskName") <> "" Then
                Dim Scrstr As String
                Scrstr = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CStr(Me.ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                ' ASP.NET emits a startup script only once per key. The separate keys therefore
                ' let a normal call and a call with IsFromPB=True both reach the same response.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", Scrstr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", Scrstr)
                End If
                ' The same names are run on the server after the client script is registered.
                FnSplitTaskGrp(CStr(Me.ViewState("ScrTaskName")), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns constant XML that maps each page control name to its display caption. Entries with
    ''' an empty PageCtlCaption element carry no caption.
    ''' </summary>
    Public Function FnXMLforCaption() As String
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
    ''' Matches a server-side task name against CreditTxn, DebitTxn and HideKeyFlds; any other name
    ''' matches no case and is ignored.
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
    ''' Renames the attachment named in lblfilename, which is relative to the OfficeNoteAttach
    ''' folder, to a name built from the branch, business date and transaction ID.
    ''' </summary>
    Sub fnrenamefile()
        Dim Fileextension As String

        Dim filepath As String
        Dim imagepath As String
        filepath = lblfilename.Text
        ' FileInfo.Extension includes the dot, e.g. ".pdf", and is empty when the name has no
        ' extension.
        Dim file As New System.IO.FileInfo(filepath)
        Fileextension = file.Extension

        ' GetValues returns Nothing for a missing key, so taking element (0) throws if
        ' OfficeNoteAttach is not configured; only the first value is used.
        Dim path As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)

        ' The folder setting and the file name are joined by plain concatenation, so the setting
        ' needs a trailing separator for the result to point inside the folder.
        imagepath = Server.MapPath(path & lblfilename.Text)

        Dim newimagepath As String

        ' The new name is the branch ID, the business-date text and the transaction ID joined by
        ' underscores, plus the original extension, e.g. "B1_<date>_T9.pdf" (the date without its slashes).
        newimagepath = Server.MapPath(path.ToString & TXTBrID.Text & "_" & Replace(LBLBusnDt.Text, "/", "") & "_" & TXTFASTxnID.Text & Fileextension)
        ' The label takes the new name before the folder checks, so it shows the new name even
        ' when the move below is skipped.
        lblfilename.Text = TXTBrID.Text & "_" & Replace(LBLBusnDt.Text, "/", "") & "_" & TXTFASTxnID.Text & Fileextension

        Dim attachfolder As String = Server.MapPath(path)
        ' Both resolved paths must lie under the attachment folder. For example, a label value of
        ' "..\x.pdf" resolves outside it, and the method returns without moving anything.
        If Not FnIsInFolder(attachfolder, imagepath) OrElse Not FnIsInFolder(attachfolder, newimagepath) Then
            Exit Sub
        End If

        ' The move happens only when the source exists. File.Move throws an IOException if a file
        ' with the new name is already there.
        If System.IO.File.Exists(imagepath) Then

            System.IO.File.Move(imagepath, newimagepath)

        End If

    End Sub

    ''' <summary>
    ''' Resolves both paths with GetFullPath, so ".." segments are collapsed before the prefix test.
    ''' A trailing separator is appended to the root so that "C:\att" does not match
    ''' "C:\att2\f.pdf". The comparison ignores case.
    ''' </summary>
    Private Function FnIsInFolder(ByVal basePath As String, ByVal fullPath As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(basePath)
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            root &= System.IO.Path.DirectorySeparatorChar
        End If
        Return System.IO.Path.GetFullPath(fullPath).StartsWith(root, System.StringComparison.OrdinalIgnoreCase)
    End Function

End Class

End Namespace
