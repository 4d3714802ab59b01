' Backs an ASP.NET page whose state lives in the shared dataset dsFlds, with a control table, a
' header table, a detail table, a defaults table and a task table. A round trip copies the page
' controls into the dataset, stamps the time, sends the dataset and ColnEntVar as XML to objOMan,
' and merges the XML it returns back into the same dataset. The returned evTaskName list is then
' run both as browser script and through a server-side dispatch. Other members blank the dataset,
' swap which of the key or non-key controls are enabled, supply control captions, and rename an
' attached file inside a configured folder.
Imports FASCommonFunctions.FASFunctions
Imports FASCommonFunctions.CommonFunctions
Imports FASCommonFunctions.FASGetValuesFromWebConfig
Imports WELNONOFRW.FRW.TTXMLMessage
Imports FASCommonFunctions.FASValidationFunctions
Imports TTtext.FRW
Imports TTDateWeb
Imports TTSelector.FRW
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports FAS.WM.ValidationFunctions
Imports FAS.WM_Data.UserLogonSchema
Imports FAS.WM.BaseFunctions
Imports FAS.WM.CommonFunctions
Imports FAS.OM
Imports TTDataAccess
Imports FAS.DAL
Imports FAS.WM
Imports FAS.Common

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page

#Region "   Declarations"

#End Region

#Region "Retun Dataset Having Field Info And Schema"
    ''' <summary>
    ''' Ensures each control, header, detail and defaults table has a row 0 and blanks its fields.
    ''' Counts and amounts get 0 and the rest get empty strings. Only row 0 is reset; any further
    ''' rows are left as they are. Each named table and column must already exist, or the indexer
    ''' throws and the Catch rethrows it.
    ''' </summary>
    Public Function FnClearDataset() As Object

        Try
            Dim dtrow As DataRow
            ' A row is added only when the table is empty, so the row 0 access below cannot fail
            ' on an empty table.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dtrow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dtrow)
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
                dtrow = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dtrow)
            End If
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
                .Item("Attach") = ""
                .Item("preadvpay") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                dtrow = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dtrow)
            End If
            With dsFlds.Tables("INT_tMiscTxnDet").Rows(0)
                .Item("TxnType") = ""
                .Item("EMICHG") = ""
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
                dtrow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrow)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' The task table only gets its row here; clearing its fields is left to
            ' ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                dtrow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dtrow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Show/Hide Key and NonKey Fields"
    ''' <summary>
    ''' Key and non-key controls always get opposite states, for example True enables non-key and
    ''' disables key controls. On a child page the parent frame's four control groups are all
    ''' disabled whatever the argument, while this page's own groups still follow it. When
    ''' IsSetFocus is set, focus goes to the first control of the group that was just enabled.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        Try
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
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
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
    ''' Focus is requested only when TXTFASTxnID is enabled, because focusing a disabled control
    ''' would fail in the browser.
    ''' </summary>
    Public Function FnFocusToFirstKCtl() As Object


        Try
            If IsChildPage Then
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

#End Region

#Region "Calling Methods of Option Manager"

    ''' <summary>
    ''' Runs the full round trip. FnAssignToDataset copies the controls in, evDateTime is stamped,
    ''' and FnSetToDB gets the serialized dataset. Element 0 of its reply is returned, and element 1
    ''' is XML merged back into dsFlds and ColnEntVar.
    ''' </summary>
    Public Function FnExecuteValues() As Object
        Try

            Dim getValue() As String
            FnAssignToDataset()

            ' The stamp is the date in Global_asax.DateFormat, two spaces, then TimeOfDay text
            ' such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)

            getValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' This merge must come before FnExecuteTask, which reads evTaskName and so needs the
            ' value the call just returned.
            objXmlMsg.FuncGetXMLString(getValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = getValue(0)
            FnExecuteTask(False)


        Catch
            Throw
        End Try
    End Function
#Region "Calling Method of OM For Print The Value"
    ''' <summary>
    ''' Follows the same steps and calls the same FnSetToDB as FnExecuteValues, so any difference in
    ''' print behaviour has to come from the data sent, not from this method.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            Dim getValue() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)
            getValue = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(getValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = getValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Passes the control and event names along with the dataset so objOMan can react to a single
    ''' UI event. The task handling afterwards is the same as for a save.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Dim getValue() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)
            getValue = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(getValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = getValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round trips, this one skips FnAssignToDataset and sends the dataset as it
    ''' already stands, since the controls hold nothing to copy at page start.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            Dim getValue() As String
            FnChangeColValues("evDateTime", Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), False)
            getValue = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(getValue(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = getValue(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Procedure Related To Execute Client Server Task"
    ''' <summary>
    ''' Splits a "|" list of task names. With a function name it builds script calls, so "A|B" with
    ''' "FnExecuteTasks" gives "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty name it
    ''' sends each task to FnExeCuteServerTasks and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim StrTskArray() As String
            Dim TskCnt As Integer
            Dim TskRCnt As Integer
            StrTskArray = Split(Value, "|")
            TskCnt = StrTskArray.Length - 1
            For TskRCnt = 0 To TskCnt
                If FnName <> "" Then
                    ' The result starts as Nothing, which & treats as an empty string, so the
                    ' first call text needs no special case.
                    FnSplitTaskGrp = FnSplitTaskGrp & FnName & "('" & _
                    StrTskArray(TskRCnt) & "');"
                Else
                    FnExeCuteServerTasks(StrTskArray(TskRCnt))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Keeps the returned task list in ViewState, so it persists across postbacks. When the list is
    ''' non-empty, it registers one startup script calling FnExecuteTasks for each task, runs the
    ''' same tasks on the server, then calls AsgnEntColintoStorage.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")


            Dim StrExeTasks As String
            If ViewState("ScrTaskName") <> "" Then
                StrExeTasks = "<SCRIPT language='javascript'>" + _
                    FnSplitTaskGrp(ViewState("ScrTaskName"), _
                    "FnExecuteTasks") + "</SCRIPT>"
                ' Two script keys let a task script from the page-build path and one from an event
                ' round trip both be emitted in one request.
                If IsFromPB = False Then
                    ' ASP.NET registers only the first script per key in a request, so a second
                    ' non-page-build round trip in the same postback adds no script.
                    RegisterStartupScript("ExecuteTask", StrExeTasks)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrExeTasks)
                End If
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()

            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns a fixed XML list that pairs each page control name with its display caption. An
    ''' empty PageCtlCaption element marks a control that has no caption.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            FnXMLforCaption = "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table><Table>    <PageCtlName>preadvpay</PageCtlName>    <PageCtlCaption>Prepayment or Advancepayment</PageCtlCaption>  </Table><Table>    <PageCtlName>EMICHG</PageCtlName>    <PageCtlCaption>EMICHG</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"


        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Server-side side of a task dispatch; a name that matches no Case does nothing.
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
#End Region
#Region "FnRenamefile"
    ''' <summary>
    ''' Renames the attached file to branch_date_transactionID plus the original extension, inside
    ''' the folder named by the first OfficeNoteAttach app setting. For example, branch BR1, date
    ''' dd/mm/yyyy and transaction T9 with a .pdf file give "BR1_dd-mm-yyyy_T9.pdf". Slashes in the
    ''' date are replaced because they are path separators.
    ''' </summary>
    Sub fnrenamefile()

        Dim stExt As String
        Dim Strfilename As String = lblfilename.Text
        Dim fi As New System.IO.FileInfo(Strfilename)
        stExt = fi.Extension
        Dim strnewfilename As String = ConfigurationSettings.AppSettings.GetValues("OfficeNoteAttach")(0)
        ' lblfilename still holds the old name here, so this maps the current file's location.
        Dim strpath As String = Server.MapPath(strnewfilename + lblfilename.Text)
        Dim newnamemapped As String = Server.MapPath(strnewfilename + TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & stExt)
        ' Both the old and new mapped paths must resolve inside the attach folder. Otherwise the
        ' method stops before touching the label or the file.
        If Not FnIsInAttachFolder(strnewfilename, strpath) OrElse Not FnIsInAttachFolder(strnewfilename, newnamemapped) Then
            Exit Sub
        End If
        ' The label takes the new name even when the file turns out to be missing below.
        lblfilename.Text = TXTBrID.Text & "_" & LBLBusnDt.Text.Replace("/", "-") & "_" & TXTFASTxnID.Text & stExt

        ' File.Move throws an IOException if a file with the new name already exists.
        If System.IO.File.Exists(strpath) Then
            System.IO.File.Move(strpath, newnamemapped)
        End If
    End Sub

    ''' <summary>
    ''' Maps base &amp; "_" so that, for a base ending in a slash, GetDirectoryName yields the base
    ''' folder itself. GetFullPath resolves any ".." segments before the comparison. A file directly
    ''' in that folder or in any subfolder passes, compared without regard to case.
    ''' </summary>
    Private Function FnIsInAttachFolder(ByVal strVirtualBase As String, ByVal strMappedPath As String) As Boolean
        Dim strBaseDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Server.MapPath(strVirtualBase & "_")))
        Dim strFileDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(strMappedPath))
        ' GetDirectoryName returns Nothing for a root path, which is treated as outside the
        ' folder.
        If strBaseDir Is Nothing OrElse strFileDir Is Nothing Then
            Return False
        End If
        strBaseDir = strBaseDir.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        strFileDir = strFileDir.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        ' Appending the separator stops a sibling folder such as "Attach2" from matching the base
        ' "Attach".
        Return String.Equals(strBaseDir, strFileDir, StringComparison.OrdinalIgnoreCase) OrElse _
            strFileDir.StartsWith(strBaseDir & System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

End Class
End Namespace
