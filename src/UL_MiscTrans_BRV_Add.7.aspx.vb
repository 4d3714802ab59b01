' Serves a page for entering a transaction with a header, detail rows and control values held in
' the dataset dsFlds. It switches the page between key mode and non-key mode by enabling or
' disabling text boxes and swapping their CSS class. It resets the first row of each dsFlds table
' to blanks. It round-trips dsFlds as XML through objOMan on save, print, UI events and page init.
' Each round trip writes the form into dsFlds first, stamps evDateTime, reads the returned XML
' back into dsFlds, and then runs the task names found in evTaskName. Those tasks run both as
' client script and as server-side Case branches, and the task list is kept in ViewState.
Imports TTDataAccess.clsDataAccess
Imports TTDataAccess.clsDBApps

Namespace WELNONO
Partial Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

#Region " Page Level Variable Declaration...."

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the key lookup text boxes to one state; Enabled=False gives Disabled=True and the class
    ''' "finddisabled" on all three.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTFASTxnID.Disabled = Not Enabled
            TTFTXTDrawnBr.Disabled = Not Enabled
            TTFTXTDrawnBnk.Disabled = Not Enabled
            ' The old class is removed before the new one is added, so each box ends up with
            ' exactly one class value, "find" or "finddisabled", that matches its disabled flag.
            TTFTXTFASTxnID.Attributes.Remove("Class")
            TTFTXTDrawnBr.Attributes.Remove("Class")
            TTFTXTDrawnBnk.Attributes.Remove("Class")
            If Enabled Then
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
    ''' Works like FnEnableSubKeyCtls, but on the four non-key lookup boxes; FnShowNonKeyFlds always
    ''' passes this method the opposite flag to the one it gives FnEnableSubKeyCtls.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled
            TTFTXTGlHeadID.Disabled = Not Enabled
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


#Region "Object/Function to get/set Values to/from Controls."
    'This function is used to set the value of the Hidden Xml Control
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            'This will assign the value from the dataset to the Hidden Xml Control
            If SetXml Then
                ' Copies the CtlName column of row 0 of TableName into the hidden field; it does
                ' nothing when SetXml is False, and it fails if that table has no rows.
                Me.Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If
        Catch
            Throw
        End Try

    End Function


    'This function will be used to clear the dataset
    Public Function FnClearDataset()
        ' For each table, a missing row 0 is created first so the following With block always has
        ' a row to blank; only row 0 is reset, and any further rows stay as they are.
        Try
            Dim drDMI, drDMID, drDoc, drCtlDef, drApplDoc As DataRow

            'First time, before the control values set any default value/ first time those value's needed.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drDMI = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(drDMI)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("IBTNo") = ""
                .Item("TranDet_GrdXml") = ""
                .Item("TranDet_TotXml") = ""
                .Item("TranDet_DelRows") = ""
                ' Count and amount columns are reset to 0 rather than an empty string.
                .Item("TranDet_GridRecCnt") = 0
                .Item("DrAmt") = 0
                .Item("CrAmt") = 0
                .Item("OprBrID") = ""
                .Item("BOID") = ""

            End With

            If dsFlds.Tables("INT_tMiscTxnHdr").Rows.Count <= 0 Then
                drDMID = dsFlds.Tables("INT_tMiscTxnHdr").NewRow()
                dsFlds.Tables("INT_tMiscTxnHdr").Rows.Add(drDMID)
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
                ' ChequeNo and InstrNo are numeric, like InstrAmt, so they are zeroed while the
                ' other header fields are blanked.
                .Item("ChequeNo") = 0
            End With

            If dsFlds.Tables("INT_tMiscTxnDet").Rows.Count <= 0 Then
                drDoc = dsFlds.Tables("INT_tMiscTxnDet").NewRow()
                dsFlds.Tables("INT_tMiscTxnDet").Rows.Add(drDoc)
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

            ' TBLCONTROLDEF holds page settings such as URL and DisableAll, which are cleared
            ' together with the data tables.
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drCtlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drCtlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""

            End With

            ' TBLOMTASK only gets its row ensured here; its columns are reset by
            ' ProcClearOMTaskDS, which receives the whole dataset.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drApplDoc = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(drApplDoc)
            End If

            Call ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try

    End Function
#End Region

    'This function used to show and hide the non key fields
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        ' On a child page every parent-form group is disabled whatever the mode; otherwise the
        ' parent non-key groups follow ShwNonKeyflds and the parent key groups take its opposite,
        ' as the page's own groups do below.
        Try
            If IsChildPage Then
                Call FnEnableParentFrmCtls(False)
                Call FnEnableParentFrmSubCtls(False)
                Call FnEnableParentFrmKeyCtls(False)
                Call FnEnableParentFrmSubKeyCtls(False)
            Else
                Call FnEnableParentFrmCtls(ShwNonKeyflds)
                Call FnEnableParentFrmSubCtls(ShwNonKeyflds)
                Call FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                Call FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If


            ' Key and non-key groups always receive opposite flags, so only one of them is
            ' editable; with ShwNonKeyflds=True the non-key boxes are enabled, the key boxes
            ' disabled, and focus goes to the first non-key control.
            Call FnEnableCtls(ShwNonKeyflds)
            Call FnEnableSubCtls(ShwNonKeyflds)

            Call FnEnableKeyCtls(Not ShwNonKeyflds)
            Call FnEnableSubKeyCtls(Not ShwNonKeyflds)

            If IsSetFocus Then
                If ShwNonKeyflds Then
                    Call FnFocusToFirstCtl()
                Else
                    Call FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Both branches make the same check: focus moves to TXTFASTxnID only when that control is
    ''' enabled, whether or not the page is a child page.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then

                If Me.TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If

            Else

                If Me.TXTFASTxnID.Enabled Then
                    SetFocus("TXTFASTxnID")
                End If

            End If
        Catch
            Throw
        End Try

    End Function

#Region "Save and Print functions"
    ' This function is used to execute the task on save
    Public Function FnExecuteValues()
        Try
            ' The form values must be in dsFlds before it is serialised, or the stored data would
            ' miss the user's latest input.
            Call FnAssignToDataset()
            ' evDateTime gets today's date in Global_asax.DateFormat, two spaces, then the current
            ' time of day.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrFnName() As String
            ' FnSetToDB returns a string array: element 0 becomes this function's result, and
            ' element 1 is the XML that is parsed back into dsFlds on the next line.
            StrFnName = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnName(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrFnName(0)
            ' Tasks run only after dsFlds has been refreshed, because FnExecuteTask reads
            ' evTaskName from the returned data.
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ' This function is used to execute the task on print
    Public Function FnPrintValues()
        ' Runs the same steps as FnExecuteValues, including the same FnSetToDB call, and returns
        ' element 0 of its result.
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrFnName() As String
            StrFnName = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnName(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = StrFnName(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    'This function handles the Call for Fn[CtlName][EventName] functionality.
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrFnName() As String
            ' Unlike save, this passes the control and event names so objOMan can choose the
            ' handler; the result array is used the same way as in FnExecuteValues.
            StrFnName = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnName(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrFnName(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    'This function initializes the Task Group sub routine on page initialization.
    Public Function FnPageInitFuncs() As String
        Try
            ' No FnAssignToDataset call comes first here, so dsFlds is sent as it stands when the
            ' page is initialised.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrFnName() As String
            StrFnName = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrFnName(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrFnName(0)
            Call FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Client side and Server side task group functions"
    'function will split the value of all the Name Value pair of 
    'Client Side task into each groups and return the  name of the fuction 

    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        ' Value "A|B" with FnName "FnExecuteTasks" returns
        ' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName, each piece is
        ' dispatched to FnExeCuteServerTasks instead, and the result stays Nothing. An empty Value
        ' still splits into one empty piece.
        Try
            Dim stSplitByKey() As String
            Dim index As Integer
            stSplitByKey = Split(Value, ChrW(124))
            For index = 0 To stSplitByKey.Length - 1
                If FnName <> "" Then
                    FnSplitTaskGrp += FnName & "('" & stSplitByKey(index) & "');"
                Else
                    FnExeCuteServerTasks(stSplitByKey(index))
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    'This code execute client side tasks to be executed
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ' The task list is kept in ViewState so it is still available on later postbacks of
            ' the page.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            Dim StrClTask As String

            ' A missing or empty task list compares equal to "", so no script is registered and no
            ' server tasks run.
            If ViewState("ScrTaskName") <> "" Then
                StrClTask = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"

                ' Separate script keys let a call from a postback and a default call each register
                ' their own startup script, since a second registration under the same key in one
                ' request is ignored.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrClTask)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrClTask)
                End If
                'Changes should be from server side only.
                Call FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Runs last, after the server tasks have had their chance to change the values.
                Call AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Other functions"
    Public Function FnXMLforCaption() As String
        Try
            ' Returns a fixed XML list that pairs page control names with display captions; some
            ' entries have an empty caption element.
            Return "<DETAIL>  <Table>    <PageCtlName>AcctID</PageCtlName>    <PageCtlCaption>Account ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BOID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CrAmt</PageCtlName>    <PageCtlCaption>Credit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>DrAmt</PageCtlName>    <PageCtlCaption>Debit Txn. Amount</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FASTxnID</PageCtlName>    <PageCtlCaption>Transaction ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GlHeadID</PageCtlName>    <PageCtlCaption>GL Head ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>IBTNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>InsGrpID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>IsRvrsl</PageCtlName>    <PageCtlCaption>Reversal</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Narration</PageCtlName>    <PageCtlCaption>Narration</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption>OprBrID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OptnID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnType</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>OptnTypeID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Miscellaneous Business Operation</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PrdID</PageCtlName>    <PageCtlCaption>Product ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TranDet</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnCyID</PageCtlName>    <PageCtlCaption>Currency ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>TxnIDHdr</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnInsGrpSlNo</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>TxnType</PageCtlName>    <PageCtlCaption>Transaction Type</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ValueDt</PageCtlName>    <PageCtlCaption>Value Date</PageCtlCaption>  </Table>  </DETAIL>"
        Catch
            Throw
        End Try
    End Function

    'This event will execute all the Server Side Task groups. 
    'All the new task groups have to be included here for execution

    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
        Try
            ' Names are matched exactly and case-sensitively; a task name with no matching Case is
            ' passed over without error, so a new task group needs its own Case here.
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
