' The page's partial class keeps its form fields in the dataset dsFlds and passes that dataset as
' XML to objOMan. It reads the XML reply back into dsFlds, then runs any tasks named in the
' reply's "evTaskName" column. Save, print, UI-event and page-init calls all follow that round
' trip. Tasks are joined by "|": each one becomes a client call to FnExecuteTasks registered as
' startup script, and is also passed to a server-side switch. Other members reset the dataset,
' switch controls between key and non-key editing, supply control captions as XML, and rename an
' attached file inside a configured folder.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.HttpServerUtility
Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM
Imports TTDateWeb.SessionManage
Imports TTDateWeb.Datamanagement
Imports TTDateWeb.FixedData
Imports TTDateWeb.ErrorHndl.clsLogError
Imports TTSelector

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Makes sure each of five tables has a first row, then blanks that row: text columns become ""
    ''' and counts and amounts become 0. Only Rows(0) is reset, so any further rows stay as they
    ''' are.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim dr As DataRow
            Dim drControlDef As DataRow
            Dim drMTH As DataRow
            Dim drMTD As DataRow
            Dim drOMTask As DataRow
            '----- Table 'TBLCONTROL'
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' A row is added only when the table is empty, so the Rows(0) access below always
                ' finds a row.
                dr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The grid record count and the two amounts are numeric, so they are reset to 0
                ' rather than "".
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            '----- Table 'INT_tMiscTxnHdr'
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drMTH = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drMTH)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("Attach") = ""
            End With
            '----- Table 'INT_tMiscTxnDet'
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drMTD = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drMTD)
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
            '----- Table 'TBLCONTROLDEF'
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drControlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drControlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            'Table 'TBLOMTASK'
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drOMTask = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drOMTask)
            End If
            ' For TBLOMTASK this method only ensures the row exists; ProcClearOMTaskDS receives
            ' the whole dataset to reset that table.
            Call ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Enables non-key controls and disables key controls when ShwNonKeyflds is True, and does the
    ''' reverse when it is False. On a child page, the parent frame's four control groups are
    ''' disabled in either case. Unless IsSetFocus is False, focus then moves to the first control
    ''' of whichever group was just enabled.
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
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            If IsSetFocus = True Then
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
    ''' Both branches act the same way: SetFocus is called for TXTFASTxnID only while it is enabled,
    ''' so a disabled field gets no focus call.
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
    ''' Calls FnAssignToDataset before serialising, so the XML sent to FnSetToDB includes whatever
    ''' it writes into dsFlds. The result array is then split: element 1 is parsed back into dsFlds,
    ''' and element 0 becomes the return value. Tasks run last, because FnExecuteTask reads
    ''' evTaskName from the dataset the reply just refreshed.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            Call FnAssignToDataset()
            ' evDateTime is the current date in Global_asax.DateFormat, then two spaces, then the
            ' time of day as text.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrNewXMl As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrNewXMl(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrNewXMl(0)

            'Execute Tasks after saving / updating table
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same steps as FnExecuteValues, including the call to FnSetToDB, and returns
    ''' element 0 of its result.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrNewXMl As String() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrNewXMl(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrNewXMl(0)
            'Execute Tasks after saving / updating table
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same round trip, but the server receives the control name and event name through
    ''' FnCallFrmUIEvent. The caller gets element 0 of the reply.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrNewXMl As String() = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrNewXMl(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrNewXMl(0)
            'Execute Tasks after saving / updating table
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this one skips FnAssignToDataset, so dsFlds is sent to
    ''' FnInitPage as it stands, with only evDateTime refreshed.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrNewXMl As String() = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrNewXMl(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrNewXMl(0)
            'Execute Tasks aftr saving / updating table
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits Value on "|". If FnName is given, it returns one JavaScript call per piece; for
    ''' example, "A|B" with "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". If
    ''' FnName is "", each piece goes to FnExeCuteServerTasks instead and the function returns
    ''' Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim strArr As String()
        Dim IntLoopCtr As Integer
        Dim TotalLoopCtr As Integer
        Try
            strArr = Split(Value, "|")
            TotalLoopCtr = strArr.Length - 1
            For IntLoopCtr = 0 To TotalLoopCtr
                If FnName <> "" Then
                    ' Each piece is placed between single quotes exactly as split, and the calls
                    ' are appended in order.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & strArr(IntLoopCtr) & "');"
                Else
                    Call FnExeCuteServerTasks(strArr(IntLoopCtr))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the tasks named in evTaskName once on the client, as startup script, and once on the
    ''' server through the switch. It does nothing when that column is empty, and the function
    ''' itself returns no value.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim StrScript As String
        Try
            ' The task string is held in ViewState so it persists across postbacks.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                StrScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' Different keys are used for postback and non-postback calls.
                    ' RegisterStartupScript emits only the first script registered under a given
                    ' key in a request, so separate keys let both be emitted.
                    RegisterStartupScript("ExecuteTask", StrScript)

                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScript)
                End If

                'this function execute client scripts
                Call FnSplitTaskGrp(CStr(ViewState("ScrTaskName")), "")
                ' The entity collection is stored into a hidden variable after the server tasks
                ' run, so their effects are in place before it is saved.
                Call AsgnEntColintoStorage() 'Store colln into hidden var between postbacks
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed XML document with a DETAIL root and one Table element per page control,
    ''' pairing PageCtlName with its display caption. Controls with no caption use an empty
    ''' PageCtlCaption element.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Receives each task name that FnSplitTaskGrp passes on when no client function name is given.
    ''' Names that are not listed match no case and leave the page unchanged.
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
    ''' Renames the uploaded attachment to branch ID, business date and transaction ID, joined by
    ''' "_", keeping the original extension. For example, branch "B01", date text "a/b/c",
    ''' transaction "T9" and file "note.pdf" give "B01_a-b-c_T9.pdf".
    ''' </summary>
    Public Sub fnrenamefile()
        Dim strfilename As String = lblfilename.Text
        Dim myfile As New System.IO.FileInfo(strfilename)
        Dim strextension As String = myfile.Extension
        ' The folder is the first value of the "OfficeNoteAttach" app setting; it is joined to
        ' both file names and mapped to a physical path.
        Dim strpath As String = System.Configuration.ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
        Dim strsrc As String = Server.MapPath(strpath & lblfilename.Text)
        Dim strdest As String = Server.MapPath(strpath & TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strextension)
        ' The label is updated before the folder check and the move, so it shows the new name even
        ' if the method exits early or the source file is absent.
        lblfilename.Text = TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & strextension

        Dim strbase As String = Server.MapPath(strpath)
        ' The move happens only when both the source path and the destination path resolve under
        ' the configured folder; otherwise the method returns without touching the disk.
        If IsInsideFolder(strbase, strsrc) = False OrElse IsInsideFolder(strbase, strdest) = False Then
            Exit Sub
        End If

        ' The move is attempted only if the source exists. File.Move throws if the destination
        ' file is already there, and this method does not catch that.
        If System.IO.File.Exists(strsrc) = True Then
            System.IO.File.Move(strsrc, strdest)
        End If

    End Sub

    ''' <summary>
    ''' Resolves both paths with GetFullPath, so ".." segments are collapsed before comparing. A
    ''' separator is appended to the root so a sibling folder does not match: with base "C:\notes",
    ''' "C:\notes2\x" fails, because it does not start with "C:\notes\". The comparison ignores
    ''' case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal strBase As String, ByVal strFull As String) As Boolean
        Dim strRoot As String = System.IO.Path.GetFullPath(strBase)
        If Not strRoot.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            strRoot &= System.IO.Path.DirectorySeparatorChar
        End If
        Return System.IO.Path.GetFullPath(strFull).StartsWith(strRoot, StringComparison.OrdinalIgnoreCase)
    End Function

End Class
End Namespace
