' Page code that keeps its state in hidden fields, ViewState and Session, fills two drop-down
' lists, turns task-group rows into client script, and sends the form to the database layer. A
' pipe-separated hidden value built from the query string supplies the SCR part that FnGetItAction
' uses as a session-key prefix; the string saved under that prefix's CALLED key is then unpacked
' into controls by ProcRetKeyFldValFrmSes. All six database methods run the same steps. They call
' FnAssignToDataset, stamp evDateTime and serialize with objXmlMsg, then call objOMan. They parse
' element 1 of the reply back into ColnEntVar and dsFlds, return element 0 and finish with
' FnExecuteTask(False). FnAsgnSessionVar and FnRetSessionVar pass the operation letter through
' Session("ParentPgAction").
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated values for MID, SCR, MPT and ACR, in that
    ''' order. Each value comes from a non-empty query-string entry; otherwise it is whatever
    ''' FnRetPageHdnVal returns for index 1 to 4 of the previous hidden value. strOrigQry must be
    ''' captured first because the field is overwritten piece by piece. Example: MID=5, SCR=AB,
    ''' MPT=P and ACR=Q on the URL give "5|AB|P|Q", with no trailing pipe.
    ''' </summary>
    Private Function FnInitScrSessions() As Object
        Try
            Dim strOrigQry As String
            strOrigQry = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strOrigQry, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strOrigQry, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strOrigQry, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strOrigQry, 4)
            End If
            ' HdnStrTag is only overwritten when the fourth value is non-empty, so an empty ACR
            ' keeps the earlier tag.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps a control's Checked property to "Y" or "N". Ctrl is late-bound, so a control with no
    ''' Checked member fails at run time, and that exception is rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Inverse of FnRtnBlnValue: only the exact string "Y" checks the control, while "y", "" or any
    ''' other value unchecks it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String) As Object
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Turns DBNull into "" for the String type, or into 0 for Int16, Int32, Int64 and Double; the
    ''' type name is trimmed and compared case-insensitively. The return value is always a trimmed
    ''' string, so a DBNull Int32 comes back as "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object) As Object
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            ' Line breaks are removed rather than replaced by spaces, so "a" & vbCrLf & "b"
            ' becomes "ab".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A missing CHILD value gives False, "YES" gives True and "NO" gives False. Any other value,
    ''' such as lowercase "yes", leaves IsChildPage unchanged, and that value is still stored in
    ''' ViewState.
    ''' </summary>
    Private Function FnVerifyChildPage() As Object
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            Me.ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The SCR part of HdnPageQryStrVal prefixes the session keys. Only when both
    ''' &lt;prefix&gt;PrntTlBarAXN and &lt;prefix&gt;CALLED exist is evOprtnTag set to the stored
    ''' action and the CALLED string unpacked; otherwise nothing changes.
    ''' </summary>
    Private Function FnGetItAction() As Object
        Try
            Dim strVuAcronym As String
            strVuAcronym = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strVuAcronym & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strVuAcronym & "CALLED") Is Nothing Then
                    Call FnChangeColValues("evOprtnTag", CStr(Session(strVuAcronym & "PrntTlBarAXN")), False)
                    Call ProcRetKeyFldValFrmSes(CStr(Session(strVuAcronym & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) script line for each TBLOMTASK row whose CTLID is
    ''' non-empty, passing the ENABLE, VISIBLE, READONLY, ROWHIDE and CLEARCTL flags lowercased and
    ''' quoted. A row with an empty CTLID is skipped entirely, including its focus target. When
    ''' several rows name FOCUSTOCTRL, the last one stays in ViewState. With no rows, TaskStr is
    ''' never assigned and Nothing is returned, which the caller treats as "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intRowCnt As Integer
            Dim TaskStr As String
            Dim intTotRecs As Integer
            Dim strFocusTo As String
            Dim strCtlID As String
            Dim StrEnable As String
            Dim StrReadOnly As String
            Dim StrVisible As String
            Dim StrRowHideCtrls As String
            Dim StrClearCtrl As String
            ' Subtracting one makes the loop run zero times on an empty table.
            intTotRecs = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For intRowCnt = 0 To intTotRecs
                With dsFlds.Tables("TBLOMTASK").Rows(intRowCnt)
                    strCtlID = ""
                    strCtlID = Trim(FnChkDBNull(.Item("CTLID"), "String"))
                    StrEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))
                    StrVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))
                    StrReadOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))
                    StrRowHideCtrls = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))
                    StrClearCtrl = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))
                    strFocusTo = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))
                    If strCtlID <> "" Then
                        ' Example: CTLID "TxtA", ENABLE "Y" and all other flags DBNull give
                        ' FnTaskGroupsProp('TxtA','y','','','','').
                        TaskStr &= "FnTaskGroupsProp('" & strCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHideCtrls & "','" & StrClearCtrl & "')" & vbCrLf
                        If strFocusTo <> "" Then
                            Me.ViewState("FocusToCtrl") = strFocusTo
                            SetFocus(strFocusTo)
                        End If
                    End If
                End With
            Next
            Return TaskStr
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Does nothing when the generated script is empty. Otherwise both branches save the script in
    ''' ViewState, and ProcRegStartOMTask receives True only if a startup script under the key
    ''' "OMTask" is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet) As Object
        Try
            Dim StrOMTaskGroupsProp As String
            StrOMTaskGroupsProp = FnOMTaskGroupsProp(dsFlds)
            If StrOMTaskGroupsProp <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    Me.ViewState("OMTaskGroup") = StrOMTaskGroupsProp
                    ProcRegStartOMTask(StrOMTaskGroupsProp, False)
                Else
                    Me.ViewState("OMTaskGroup") = StrOMTaskGroupsProp
                    ProcRegStartOMTask(StrOMTaskGroupsProp, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Finds the Table element under DETAIL whose PageCtlName equals StrName and writes ResValue
    ''' into its first PageCtlCaption child. It then returns ResValue. If ResValue is Nothing or ""
    ''' (equal under VB string comparison), no element matches, or it has no caption child, the XML
    ''' is untouched and strCaptn is returned.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnIsSet As Boolean
            Dim xnl As XmlNodeList
            Dim xnNw As XmlNode
            Dim xPath As String
            Dim PageSectionValue As String
            blnIsSet = False
            If ResValue <> Nothing Then
                xPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xnNw = xmlDoc.SelectSingleNode(xPath)
                If Not IsNothing(xnNw) Then
                    xnl = xnNw.ParentNode.SelectNodes("PageCtlCaption")
                    If xnl.Count > 0 Then
                        xnl.Item(0).InnerText = ResValue
                        blnIsSet = True
                    End If
                End If
            End If
            If blnIsSet = True Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated name|value pairs and stores each one in Session.
    ''' Example: "A|1,,B|2,C" sets Session("A") to "1" and Session("B") to "2". The empty entry and
    ''' "C" (no pipe) are skipped, and any text after a second pipe is ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM() As Object
        Try
            Dim i As Integer
            Dim TotControls As Integer
            Dim StrSplitter() As String
            Dim SplitId() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSplitter = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                TotControls = StrSplitter.Length - 1
                For i = 0 To TotControls
                    If StrSplitter(i) <> "" Then
                        ReDim SplitId(2)
                        SplitId = FnSplit(StrSplitter(i), "|")
                        If SplitId.Length > 1 AndAlso SplitId(0) <> "" Then
                            Session(SplitId(0)) = SplitId(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wrapper over the Visual Basic Split. The exception handling only rethrows, so errors reach
    ''' the caller unchanged.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refills the list named by CtlID: CBOTxnType from purpose TXNTYP and CBOTxnCyID from CY. Any
    ''' other ID, including a differently cased one, does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String) As Object
        Try
            Select Case CtlID
                Case "CBOTxnType"
                    Call FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    Call FnFillcombo(CBOTxnCyID, "CY")
            End Select
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Normally it moves a '#'-separated change whose first segment differs from ToolTxt out of
    ''' HdnDynTlBrChange into ViewState and clears the field. When IsFrmErrMsg is True, it moves a
    ''' saved change whose first segment equals ToolTxt back into the field and clears ViewState.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False) As Object
        Try
            Dim DynTlBarChg() As String
            Dim strDynChgTemp() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    DynTlBarChg = Split(HdnDynTlBrChange.Value, "#")
                    If DynTlBarChg(0) <> ToolTxt.Value Then
                        Me.ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else

                If Me.ViewState("DynTlBar") <> "" Then
                    strDynChgTemp = Split(Me.ViewState("DynTlBar"), "#")
                    If strDynChgTemp(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reloads the drop-down with the list objOMan returns for strPurpose, after stamping
    ''' evDateTime into the request. Items are a blank-valued &lt;Select&gt; entry followed by one
    ''' item per row of the first table. Text comes from column 0 and value from column 1, or column
    ''' 0 serves as both when the table has only one column.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String) As Object
        Try
            Dim dsLIfill As DataSet
            Dim icnt As Integer
            Dim I As Integer
            Dim CbotxtValue As String = "<Select>"
            Dim CboValue As String = ""
            Dim objDt As System.Data.DataTable
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            dsLIfill = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                CbotxtValue = ctrlName.SelectedItem.Text
                CboValue = ctrlName.SelectedItem.Value
            End If
            ' The selection is read before Clear because clearing the items discards it.
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New WebControls.ListItem("<Select>", ""))
            If dsLIfill.Tables.Count > 0 Then
                objDt = dsLIfill.Tables(0)
                If objDt.Rows.Count > 0 Then
                    For icnt = 0 To objDt.Rows.Count - 1
                        If objDt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New WebControls.ListItem(objDt.Rows(icnt)(0), objDt.Rows(icnt)(1)))
                        Else
                            ctrlName.Items.Add(New WebControls.ListItem(objDt.Rows(icnt)(0), objDt.Rows(icnt)(0)))
                        End If

                    Next
                End If
                objDt = Nothing
            End If
            ' If the earlier value is missing from the refilled list, nothing is selected. With no
            ' earlier selection the value is "" and the <Select> item is chosen again.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(CboValue, "String"))) Then
                ctrlName.Items.FindByValue(FnChkDBNull(CboValue, "String")).Selected = True
            End If
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Splits the key string on StrSeperator. Segments 3, 4 and 5 go to HDNIBTNo, TXTFASTxnID and
    ''' LBLBusnDt; later segments are ignored. Example: a string with segments 0 to 4 sets HDNIBTNo
    ''' and TXTFASTxnID, and LBLBusnDt keeps its old text.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
        Try
            Dim strArr() As String
            Dim RowCnt As Integer
            Dim TotRows As Integer
            Dim ToolBarTxt As String
            strArr = Split(KeyWords, StrSeperator)
            TotRows = strArr.Length - 1
            For RowCnt = 3 To TotRows
                Select Case RowCnt
                    Case 3
                        HDNIBTNo.Value = strArr(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = strArr(4).ToString()
                    Case 5
                        LBLBusnDt.Text = strArr(5).ToString()
                End Select
            Next
            ' Segment 2 holds the toolbar action. "C" becomes "M", an empty value becomes "Z", and
            ' anything else is kept. A string with fewer than three segments has no strArr(2)
            ' and also gives "Z".
            If strArr.Length > 2 Then
                ToolBarTxt = strArr(2)
                Select Case ToolBarTxt
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = strArr(2)
                End Select
                ' A primary key left in Session is copied to the page, the parent button is shown
                ' and FnToolbarActions replays the action. PRIMARYKEY is then cleared whether or
                ' not it was set, so a later call does not reuse it.
                If Not (Session("PRIMARYKEY") Is Nothing) Then
                    HDN_HDU_PK_ID.Value = CStr(Session("PRIMARYKEY"))
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = CStr(Session("ACRONYM"))
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the first letter of the operation tag for FnRetSessionVar to read back.
    ''' ViewState("OprtnTagTemp") takes precedence over evOprtnTag, and a leading "G" is stored as
    ''' "N". Examples: "GET" gives "N" and "M" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar() As Object
        Try
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                If Left(Me.ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(Me.ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Screen type "V" forces "V"; otherwise the letter saved by FnAsgnSessionVar is restored. It
    ''' then becomes evOprtnTag before FnAssignToDataset runs.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            Call FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the form into dsFlds first so the serialized XML carries current entries, and
    ''' refreshes evDateTime before serializing. After FnSetToDB, element 1 is parsed back into
    ''' ColnEntVar and dsFlds. FnExecuteTask(False) runs last so it sees the refreshed data, and
    ''' element 0 is returned.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as FnSaveValues, but through FnFetchFrmDB, and the result is typed as String.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Its code matches FnRetValues, including the FnFetchFrmDB call, so any difference in the
    ''' request comes only from the values already in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same fetch steps as FnRetValues; dsFlds holds the reply afterwards.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same fetch steps as FnRetValues; element 0 of the reply is the return value.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sends the serialized form to FnDeleteFrmDB. dsFlds and ColnEntVar then hold the parsed reply
    ''' before FnExecuteTask(False) runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim strArr() As String
            FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
