' Code-behind for a transaction entry page that keeps its field values in the dataset dsFlds and
' sends them to the OM_MiscTrans business object for page init, save, print and UI events. Each
' round trip copies the controls into dsFlds, stamps evDateTime, sends the dataset as XML and
' reads the returned XML back into the same dataset. FnExecuteTask then reads evTaskName from that
' result, splits it on "|" and emits one client-side JavaScript call per task, and also passes
' each task to the server-side dispatcher. FnClearDataset resets the dataset, and FnShowNonKeyFlds
' switches between the key-field and data-entry control groups. A separate routine renames an
' uploaded attachment inside a configured folder.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System
Imports System.IO
Imports System.Configuration
Imports TTUtils.CmnFunctions
Imports TTUtils.CmnClass
Imports ProcBase.ClsGLOBAL
Imports ProcBase.ClsGLOBAL.FixedPara.Filter
Imports TTSelector
Imports Lookup_TableScreensUI.Lookup_Tables_Aspx
Imports System.Collections.Generic
Imports System.Web.Security
Imports ProcBase.ClsGLOBAL.FixedPara
Imports FS.ClsConfig
Imports FS.FixedPara


#End Region

Namespace WELNONO
    Partial Public Class UL_MiscTrans_Add
        Inherits System.Web.UI.Page
#Region "Variable Declaration"

#End Region

#Region "Function To clear riad/dropdowns/multidrp down values"
        ''' <summary>
        ''' Ensures each of the five working tables in dsFlds has a first row, then blanks that row;
        ''' only row 0 is reset, so any further rows keep their values. Text fields become "" while
        ''' the grid count and the debit and credit amounts become 0.
        ''' </summary>
        Function FnClearDataset() As Object
            Try
                Dim KeyRow As DataRow
                Dim KeyRow1 As DataRow
                Dim KeyRow2 As DataRow
                Dim KeyRow4 As DataRow
                Dim KeyRow5 As DataRow

                With dsFlds
                    ' Rows(0) would throw on an empty table, so a blank row is added first; the
                    ' same guard is repeated for every table below.
                    If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                        KeyRow = .Tables("TBLCONTROL").NewRow()
                        .Tables("TBLCONTROL").Rows.Add(KeyRow)
                    End If
                    With .Tables("TBLCONTROL").Rows(0)
                        .Item("IBTNo") = ""
                        .Item("TranDet_GrdXml") = ""
                        .Item("TranDet_TotXml") = ""
                        .Item("TranDet_DelRows") = ""
                        ' The grid XML, totals and deleted-row lists are emptied together with the
                        ' record count, so the grid starts from zero rows.
                        .Item("TranDet_GridRecCnt") = 0
                        .Item("DrAmt") = 0
                        .Item("CrAmt") = 0
                        .Item("OprBrID") = ""
                        .Item("BOID") = ""
                    End With

                    If .Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                        KeyRow1 = .Tables("INT_tMiscTxnHdr").NewRow()
                        .Tables("INT_tMiscTxnHdr").Rows.Add(KeyRow1)
                    End If
                    With .Tables("INT_tMiscTxnHdr").Rows(0)
                        .Item("FASTxnID") = ""
                        .Item("IsRvrsl") = ""
                        .Item("BusnDt") = ""
                        .Item("InsGrpID") = ""
                        .Item("Attach") = ""

                    End With

                    If .Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                        KeyRow2 = .Tables("INT_tMiscTxnDet").NewRow()
                        .Tables("INT_tMiscTxnDet").Rows.Add(KeyRow2)
                    End If
                    With .Tables("INT_tMiscTxnDet").Rows(0)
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

                    If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                        KeyRow4 = .Tables("TBLCONTROLDEF").NewRow()
                        .Tables("TBLCONTROLDEF").Rows.Add(KeyRow4)
                    End If
                    With .Tables("TBLCONTROLDEF").Rows(0)
                        .Item("HDU_PK_ID") = ""
                        .Item("URL") = ""
                        .Item("DynTlBrChange") = ""
                        .Item("DisableAll") = ""

                    End With

                    ' TBLOMTASK only gets its first row here; its fields are blanked by
                    ' ProcClearOMTaskDS, which runs after every table has been prepared.
                    If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                        KeyRow5 = .Tables("TBLOMTASK").NewRow()
                        .Tables("TBLOMTASK").Rows.Add(KeyRow5)
                    End If

                ProcClearOMTaskDS(dsFlds)

                End With
            Catch ex As Exception
                ' Rethrows the original exception unchanged, so callers see the real failure
                ' point; every other method in this class uses the same pattern.
                Throw

            End Try
        End Function
#End Region

#Region "Function to Enable/disable controls was decided based on chkLstVald checkbox list"
        'This function calls Procedure to Enable/disable Group of controls based on Code group level 
        'here all the controls placed inside tlbrPnlBtn will be grouped under one category based objecName
        'and Depending upon var ShwNonKeyflds and Key Field Both will be called. The one which is false 
        'will be set to opppiste 
        'If you modify this function please make sure you take care of existing functionality 
        Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
            ' Key controls and non-key controls always take opposite states: True enables the
            ' data-entry groups and locks the key groups, and False does the reverse.
            Try
                'Related to the chkLstVald multiple checkbox list. please make sure it works fin
                'Add ctrl/group code here to Enable/disable depend on the Result chkLstVald.get
                With Me
                    ' On a child page all four parent-form groups are disabled whatever the flag,
                    ' so only this page's own controls follow ShwNonKeyflds.
                    If .IsChildPage Then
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
                    ' Focus goes to the first control of whichever group was just enabled; passing
                    ' IsSetFocus False leaves focus where it is.
                    If IsSetFocus Then
                        If ShwNonKeyflds Then
                            .FnFocusToFirstCtl()
                        Else
                            .FnFocusToFirstKCtl()
                        End If
                    End If
                End With
            Catch
                Throw
            End Try
        End Function
#End Region

#Region "Set the Focus based on fnShowNonKeyflds variable"
        'This function Set the cursor to first contrl on page based on flag
        'If the Keyflds are disabled flag is false 
        'If the keyflds are enables flag is true // please make sure you take care of existing functionality
        Function FnFocusToFirstKCtl() As Object
            ' Both branches act the same: focus goes to the transaction ID box only while it is
            ' enabled, otherwise no focus is set.
            Try
                If IsChildPage Then
                    'You must set the Focus control here
                    If TXTFASTxnID.Enabled Then
                        SetFocus("TXTFASTxnID")
                    End If
                Else
                    'You must set the Focus control here
                    If TXTFASTxnID.Enabled Then
                        SetFocus("TXTFASTxnID")
                    End If
                End If

            Catch
                Throw
            End Try
        End Function
#End Region
        ''' <summary>
        ''' Save round trip: the controls are copied into dsFlds, a new message helper and business
        ''' object are created for each call, and element 0 of FnSetToDB's result is returned.
        ''' </summary>
        Function FnExecuteValues() As Object
            Try
                Dim strRtn() As String
                Me.FnAssignToDataset()
                objXmlMsg = New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
                objOMan = New FAS.OM.OM_MiscTrans
                ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeOfDay text
                ' such as 14:05:09.1234567.
                Me.FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                strRtn = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                ' Element 1 of the reply is XML that overwrites dsFlds, so FnExecuteTask reads the
                ' evTaskName the server returned, not the one sent.
                objXmlMsg.FuncGetXMLString(strRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnExecuteValues = strRtn(0)
                FnExecuteTask()
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Follows the same steps as FnExecuteValues, including the FnSetToDB call; it differs only
        ''' in its name.
        ''' </summary>
        Function FnPrintValues() As Object
            Try
                Dim strRtn() As String
                Me.FnAssignToDataset()
                objXmlMsg = New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
                objOMan = New FAS.OM.OM_MiscTrans
                Me.FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                strRtn = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                objXmlMsg.FuncGetXMLString(strRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnPrintValues = strRtn(0)
                FnExecuteTask()
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Same round trip as the save, but FnCallFrmUIEvent also receives the name of the control
        ''' and the event that fired.
        ''' </summary>
        Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
            Try
                Dim strRtn() As String
                Me.FnAssignToDataset()
                objXmlMsg = New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
                objOMan = New FAS.OM.OM_MiscTrans
                Me.FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                strRtn = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
                objXmlMsg.FuncGetXMLString(strRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnUIEventRtnFuncs = strRtn(0)
                FnExecuteTask()
            Catch
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Unlike the other round trips this skips FnAssignToDataset, so dsFlds is sent as it
        ''' stands, for example just after FnClearDataset.
        ''' </summary>
        Function FnPageInitFuncs() As String
            Try
                Dim strRtn() As String

                objXmlMsg = New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
                objOMan = New FAS.OM.OM_MiscTrans
                Me.FnChangeColValues("evDateTime", Format(Now.Date(), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                strRtn = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                objXmlMsg.FuncGetXMLString(strRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
                FnPageInitFuncs = strRtn(0)
                FnExecuteTask()

            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' With a function name each task becomes a JavaScript call; with an empty name each task
        ''' is run on the server instead.
        ''' </summary>
        Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
            'Here the costing function is passed to generate to the JS function separated by |
            'this function spilts the | and sends to execute task one after the other
            Try
                Dim varServerTask() As String
                Dim j As Integer = 0, taskcount As Integer = 0
                Dim KeyVal As String

                ' Example: Value "A|B" with FnName "FnExecuteTasks" yields
                ' "FnExecuteTasks('A');FnExecuteTasks('B');". Task text is placed inside the
                ' quotes as it is.
                varServerTask = Split(Value, "|")
                ' taskcount is the last index, and Split returns at least one element, so a value
                ' without "|" still gives one pass.
                taskcount = varServerTask.Length - 1
                For j = 0 To taskcount
                    If FnName <> "" Then
                        'Execute task done at client side
                        KeyVal = KeyVal & FnName & "('" & varServerTask(j) & "');"
                    Else
                        'Execute task done at server side
                        FnExeCuteServerTasks(varServerTask(j))
                    End If
                Next
                ' In the server mode nothing is appended, so the returned text is only meaningful
                ' when FnName is given.
                Return KeyVal
            Catch
                Throw
            End Try
        End Function

        Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
            Try
                ' The task list is kept in ViewState so it persists with the page; when it is
                ' empty no script is registered and no server task runs.
                ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
                If ViewState("ScrTaskName") <> "" Then
                    ' The whole task chain is wrapped in one SCRIPT block, so the client runs the
                    ' tasks in the order the server listed them.
                    Dim JCodeGenerate As String = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") + "</SCRIPT>"
                    ' Two different script keys let a call from IsFromPB and a normal call each
                    ' register a block in the same request; a second registration under the same
                    ' key is ignored.
                    If IsFromPB = False Then
                        RegisterStartupScript("ExecuteTask", JCodeGenerate)
                    Else
                        RegisterStartupScript("DefaultExecuteTask", JCodeGenerate)
                    End If

                    'Server task :only assign value to the data grid object
                    FnSplitTaskGrp(ViewState("ScrTaskName"), "")

                    'Here only task values will be assign and later codegenerate will call function generatia java coding
                    AsgnEntColintoStorage()
                End If
            Catch
                Throw
            End Try
        End Function

#Region "Functiont to receive msg for Caption "

        ''' <summary>
        ''' Returns a fixed XML list that pairs each page control name with its caption; an empty
        ''' PageCtlCaption element means that control has no caption text, and the PGCaption entry
        ''' carries the page title.
        ''' </summary>
        Function FnXMLforCaption() As String
            Try
                Return "<DETAIL>" &
                "  <Table>" &
                "    <PageCtlName>AcctID</PageCtlName>" &
                "    <PageCtlCaption>Account ID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>BOID</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>BrID</PageCtlName>" &
                "    <PageCtlCaption>Branch ID</PageCtlCaption>" &
                "  </Table>" &
                 "  <Table>" &
                "    <PageCtlName>BusnDt</PageCtlName>" &
                "    <PageCtlCaption>Business Date</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>CrAmt</PageCtlName>" &
                "    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>DrAmt</PageCtlName>" &
                "    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>FASTxnID</PageCtlName>" &
                "    <PageCtlCaption>Transaction ID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>GlHeadID</PageCtlName>" &
                "    <PageCtlCaption>GL Head ID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>IBTNo</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>InsGrpID</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>IsRvrsl</PageCtlName>" &
                "    <PageCtlCaption>Reversal</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>Narration</PageCtlName>" &
                "    <PageCtlCaption>Narration</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>OprBrID</PageCtlName>" &
                "    <PageCtlCaption>OprBrID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>OptnID</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>OptnType</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>OptnTypeID</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>PGCaption</PageCtlName>" &
                "    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>PrdID</PageCtlName>" &
                "    <PageCtlCaption>Product ID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>TranDet</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>TxnCyID</PageCtlName>" &
                "    <PageCtlCaption>Currency ID</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>TxnIDHdr</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>TxnInsGrpSlNo</PageCtlName>" &
                "    <PageCtlCaption />" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>TxnType</PageCtlName>" &
                "    <PageCtlCaption>Transaction Type</PageCtlCaption>" &
                "  </Table>" &
                "  <Table>" &
                "    <PageCtlName>ValueDt</PageCtlName>" &
                "    <PageCtlCaption>Value Date</PageCtlCaption>" &
                "  </Table>" &
                "</DETAIL>"

            Catch
                Throw
            End Try
        End Function

        Private Function FnExeCuteServerTasks(ByVal TaskName As String) As Object
            'Here you will get the task name and based on that generate your function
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

        ''' <summary>
        ''' Renames the uploaded attachment to branch ID, business date and transaction ID joined by
        ''' "_", keeping the original extension. For example, branch B01, a date with slashes and
        ''' transaction T9 with file note.pdf becomes B01_&lt;date with hyphens&gt;_T9.pdf.
        ''' </summary>
        Public Sub fnrenamefile()

            Dim fileattachpath As String
            Dim fi As FileInfo
            Dim exte As String
            fileattachpath = lblfilename.Text
            fi = New FileInfo(fileattachpath)
            exte = fi.Extension
            ' The first value of the OfficeNoteAttach setting is joined straight to the file name
            ' with no separator added, so it must already end with one.
            Dim strAttachPath As String = ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
            Dim pth As String
            Dim pathlogfile As String
            Dim strAttachRoot As String = Server.MapPath(strAttachPath)
            pth = Server.MapPath(strAttachPath + lblfilename.Text)


            ' Slashes in the business date become hyphens so the date can appear in a file name.
            pathlogfile = Server.MapPath(strAttachPath + TXTBrID.Text & "_" + LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & exte)

            ' The label takes the new name before the existence check, so it shows that name even
            ' when no file is moved.
            lblfilename.Text = TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & exte


            ' The file is moved only if the source exists and both the old and new full paths
            ' resolve inside the attachment root; File.Move raises an error if the target file
            ' already exists, and nothing here catches it.
            If System.IO.File.Exists(pth) = True AndAlso FnIsInAttachFolder(strAttachRoot, pth) AndAlso FnIsInAttachFolder(strAttachRoot, pathlogfile) Then

                System.IO.File.Move(pth, pathlogfile)
            End If


        End Sub

        ''' <summary>
        ''' Both paths go through GetFullPath, which resolves relative segments before the prefix
        ''' test, and the comparison ignores case.
        ''' </summary>
        Private Function FnIsInAttachFolder(ByVal strRoot As String, ByVal strPath As String) As Boolean
            Dim strBase As String = Path.GetFullPath(strRoot)
            ' The trailing separator stops a sibling folder such as "att2" from matching root
            ' "att"; a path equal to the root itself then fails the test.
            If Not strBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                strBase = strBase & Path.DirectorySeparatorChar
            End If
            Return Path.GetFullPath(strPath).StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
        End Function

    End Class
End Namespace
