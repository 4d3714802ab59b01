' Code-behind for a miscellaneous transaction page that round-trips its form data through the
' operation manager objOMan. Execute, print, UI-event and page-init actions follow one pattern:
' stamp evDateTime, build an XML string from ColnEntVar and dsFlds with objXmlMsg, pass it to
' objOMan, load the returned XML back into dsFlds, and then run the tasks named in evTaskName.
' Each task name is sent to the browser as a FnExecuteTasks script call and is also dispatched on
' the server. The remaining methods blank the dataset rows, switch between key and non-key control
' states, and supply control captions as XML.
#Region "NameSpace"
Imports System.Data
Imports System.Data.SqlClient
Imports DAL_FAS.FAS
Imports DAL_FAS.FAS.clsGlobal
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.FAS.OM
#End Region
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "Declaration"
#End Region

#Region "Controls"
#End Region

#Region "enable DisableSubControls"

    ''' <summary>
    ''' Makes no change to any control, although FnShowNonKeyFlds calls it alongside the other
    ''' parent-form toggles.
    ''' </summary>
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            ' A bare Throw rethrows the original exception with its stack trace intact, and every
            ' method in this class handles errors this way.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Enables or disables the four TTFTXT lookup inputs together and gives them a CSS class that
    ''' matches the new state.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled
            ' The existing class is removed first so that each input ends up with only the class
            ' chosen below, whichever state it had before.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")
            TTFTXTGlHeadID.Attributes.Remove("Class")
            If Enabled Then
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

#Region "Get & Set Parent form Details to and from Hidden field"

    ''' <summary>
    ''' Only SetXml = True has an effect: it copies column CtlName of row 0 of table TableName into
    ''' Hdnxml. The table must already hold a row, as FnClearDataset guarantees for the tables it
    ''' resets.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "Procedures to Initialize Primary Datasable"


    ''' <summary>
    ''' Makes sure row 0 exists in each working table and resets its fields. A row is added only
    ''' when the table is empty, so an existing row 0 is reused and overwritten, and any later rows
    ''' are left alone.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then dsFlds.Tables("TBLCONTROL").Rows.Add(dsFlds.Tables("TBLCONTROL").NewRow())
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' The grid record count and the two amounts are reset to 0 rather than to an empty
                ' string.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(dsFlds.Tables("INT_tMiscTxnHdr").NewRow())
            With dsFlds.Tables("INT_tMiscTxnHdr").Rows(0)
                .Item("FASTxnID") = ""
                .Item("IsRvrsl") = ""
                .Item("BusnDt") = ""
                .Item("InsGrpID") = ""
            End With
            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(dsFlds.Tables("INT_tMiscTxnDet").NewRow())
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
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dsFlds.Tables("TBLCONTROLDEF").NewRow())
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            ' Only the row is ensured here; its columns are cleared by ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then dsFlds.Tables("TBLOMTASK").Rows.Add(dsFlds.Tables("TBLOMTASK").NewRow())
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Display Page"

    ''' <summary>
    ''' Passing True enables the non-key controls and disables the key controls, and passing False
    ''' does the reverse. On a child page every parent-form control is disabled whatever the
    ''' argument. When IsSetFocus is set, focus then goes to the first control of the side that was
    ''' just enabled.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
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
    ''' Both branches behave the same way: focus moves to TXTFASTxnID only while it is enabled,
    ''' otherwise focus is left unchanged.
    ''' </summary>
    Public Function FnFocusToFirstKCtl() '! Set Focus to First Control 
        Try

            If IsChildPage Then

                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            Else

                If TXTFASTxnID.Enabled Then SetFocus("TXTFASTxnID")
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Buttons Click Function"

    ''' <summary>
    ''' Control values must be copied into dsFlds first, so the XML sent reflects the form. Element
    ''' 0 of the manager's reply is returned, and element 1 is XML that is loaded back into dsFlds.
    ''' FnExecuteTask runs last so that it reads the evTaskName value returned by the manager.
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, then two spaces, then the time
            ' of day as text.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strQuerystr() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strQuerystr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strQuerystr(0)
            FnExecuteTask()
            Return FnExecuteValues
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence as FnExecuteValues. The result reaches the caller through the
    ''' assignment to the function name, since there is no Return statement.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strQuerystr() = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strQuerystr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strQuerystr(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Fn Call From UIEvent"

    ''' <summary>
    ''' Same sequence again, but it also passes the triggering control name and event name to
    ''' FnCallFrmUIEvent.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strQuerystr() = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strQuerystr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strQuerystr(0)
            FnExecuteTask()
            Return FnUIEventRtnFuncs
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Page Init Tasks"

    ''' <summary>
    ''' Unlike the other actions, this one does not call FnAssignToDataset, so the XML is built from
    ''' dsFlds as it already stands rather than from the controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strQuerystr() = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strQuerystr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strQuerystr(0)
            FnExecuteTask()
            Return FnPageInitFuncs
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Execute Task"

    ''' <summary>
    ''' Splits Value on "|". With a FnName, it builds one script call per piece; for example,
    ''' "HideKeyFlds|DebitTxn" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('HideKeyFlds');FnExecuteTasks('DebitTxn');". With an empty FnName, each
    ''' piece is handed to FnExeCuteServerTasks instead and no text is built.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim LoopCounter As Integer, RecordCount As Integer
            Dim s() = Split(Value, "|")
            Dim Tempstr As String
            RecordCount = s.Length - 1
            For LoopCounter = 0 To RecordCount
                If FnName <> "" Then
                    Tempstr += FnName & "('" & s(LoopCounter) & "');"
                Else
                    FnExeCuteServerTasks(s(LoopCounter))
                End If
            Next
            FnSplitTaskGrp = Tempstr
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads evTaskName once and keeps it in ViewState. An empty value skips script registration,
    ''' the server-side tasks and the storage call.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim ExeCuteScr As String = "<SCRIPT language='javascript'>" & _
                FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & _
                "</SCRIPT>"
                ' RegisterStartupScript ignores a key that is already registered in the same
                ' request, so the separate postback key lets both variants register their script.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", ExeCuteScr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", ExeCuteScr)
                End If
                ' The same task list is run a second time, now on the server side, and then
                ' AsgnEntColintoStorage is called.
                Call FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                Call AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Caption Function for Popup Grid"

    ''' <summary>
    ''' Returns a fixed list that pairs each page control name with its caption; entries with an
    ''' empty PageCtlCaption have no caption text.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Procedure to Call Server Task"

    ''' <summary>
    ''' Receives one task name at a time from FnSplitTaskGrp. The three listed names run no
    ''' statements, and any other name matches no case, so nothing happens.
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

End Class
End Namespace
