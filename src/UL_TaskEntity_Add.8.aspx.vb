' Backs a page for adding or editing a task entity and its parameter grid by turning the screen
' controls into the shared dataset dsFlds and exchanging it with objOMan as XML. FnInitDataset
' builds dsFlds once with five one-row tables. Each later request runs FnAssignToDataset to copy
' the current control values into row 0 of those tables, stamps evDateTime, and serialises
' ColnEntVar and dsFlds through objXmlMsg. The component's reply is parsed back into the same
' objects before FnExecuteTask runs. Other helpers fill the combos, route toolbar and session
' state between pages, and turn TBLOMTASK rows into client script that sets control properties.
Imports System.Web
Imports TransictionControl
Imports TTSelector.XMLMessage
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Namespace WELNONO
Partial Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds one client call per TBLOMTASK row with a non-empty CTLID, each ended by vbCrLf. The
    ''' flag columns are trimmed and lowercased, but the control ID is not. ENABLE is passed second,
    ''' VISIBLE third and READONLY fourth. For example, CTLID "TXTPath", ENABLE "Y", VISIBLE "N",
    ''' CLEARCTL "y" and empty READONLY and ROWHIDE give
    ''' FnTaskGroupsProp('TXTPath','y','n','','','y'). If no row has a CTLID, the return variable is
    ''' never assigned and stays Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim clmnVisible As String
            Dim clmnReadonly As String
            Dim clmnReadOnReg As String
            Dim rowhide As String
            Dim clearctl As String
            Dim ctlID As String
            Dim focustoctrl As String
            Dim dtrow As DataRow
            For i As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dtrow = dsFlds.Tables("TBLOMTASK").Rows(i)
                ctlID = ""
                ctlID = Trim(FnChkDBNull(dtrow("CTLID"), "String"))
                clmnVisible = LCase(Trim(FnChkDBNull(dtrow("ENABLE"), "String")))
                clmnReadOnReg = LCase(Trim(FnChkDBNull(dtrow("VISIBLE"), "String")))
                clmnReadonly = LCase(Trim(FnChkDBNull(dtrow("READONLY"), "String")))
                rowhide = LCase(Trim(FnChkDBNull(dtrow("ROWHIDE"), "String")))
                clearctl = LCase(Trim(FnChkDBNull(dtrow("CLEARCTL"), "String")))
                focustoctrl = Trim(FnChkDBNull(dtrow("FOCUSTOCTRL"), "String"))
                If Not (ctlID = "") Then
                    FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & ctlID & "','" & clmnVisible & "','" & clmnReadOnReg & "','" & clmnReadonly & "','" & rowhide & "','" & clearctl & "')" & vbCrLf
                    ' Only rows with a control ID reach this point. Because each one overwrites
                    ' ViewState("FocusToCtrl"), the last such row with a focus target is the one
                    ' kept.
                    If Not (focustoctrl = "") Then
                        ViewState("FocusToCtrl") = focustoctrl
                        SetFocus(focustoctrl)
                    End If
                End If
                dtrow = Nothing
            Next
        Catch
            ' A bare Throw rethrows the same exception with its stack, so every method in this
            ' class passes errors straight to its caller.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores the generated script in ViewState and registers it. The second argument is True when
    ''' a startup script under the key "OMTask" is already registered on the page.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrJSOMTaskGroup As String = FnOMTaskGroupsProp(dsFlds)
            ' In Visual Basic, Nothing compares equal to "", so a Nothing result from
            ' FnOMTaskGroupsProp also skips registration and leaves ViewState untouched.
            If Not StrJSOMTaskGroup = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrJSOMTaskGroup
                    ProcRegStartOMTask(StrJSOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = StrJSOMTaskGroup
                    ProcRegStartOMTask(StrJSOMTaskGroup, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Finds the DETAIL/Table element whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption with ResValue. If it does, it returns ResValue; otherwise it returns strCaptn
    ''' unchanged. For example, StrName "TXTTaskId" and ResValue "Task Code" rewrite that caption
    ''' inside xmlDoc and return "Task Code".
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim xmlNodList As System.Xml.XmlNodeList
            Dim xmlNod As System.Xml.XmlNode
            Dim strPath As String
            Dim blnFlg As Boolean = False
            ' In Visual Basic, an empty string also equals Nothing here, so an empty ResValue
            ' never replaces a caption and strCaptn is returned.
            If Not (ResValue = Nothing) Then
                strPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNod = xmlDoc.SelectSingleNode(strPath)
                'any row with pagectlname = given ctlname exist or not
                If IsNothing(xmlNod) = False Then
                    xmlNodList = xmlNod.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodList.Count > 0 Then
                        'Row is there with pagectlcaption
                        xmlNodList.Item(0).InnerText = ResValue
                        blnFlg = True
                    End If
                End If
            End If
            If blnFlg = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated "key|value" pairs and copies each into Session.
    ''' For example, "A|1,B|2" sets Session("A")="1" and Session("B")="2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim SessionsArray As String()
            Dim SessionArray As String()
            If Not (FnRtnColValue("evOMSessionValue") = "") Then
                SessionsArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For r As Integer = 0 To SessionsArray.Length - 1
                    ' Empty entries, such as the one after a trailing comma, are skipped. So is an
                    ' entry without a "|".
                    If SessionsArray(r) <> "" Then
                        ReDim SessionArray(2)
                        SessionArray = FnSplit(SessionsArray(r), "|")
                        ' A pair with an empty key, such as "|5", is ignored. With extra pipes, as
                        ' in "A|1|x", only the first two parts are used.
                        If SessionArray.Length > 1 AndAlso Not (SessionArray(0) = "") Then
                            Session(SessionArray(0)) = SessionArray(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Strings.Split returns a one-element array holding "" for an empty input, so callers always
    ''' get at least one entry.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Strings.Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Maps a control ID to the list purpose used to refill that combo. CBOCompFnRtnType and
    ''' CBOPrmType share the "DATTYP" list. Any other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOBasedOn"
                    FnFillcombo(CBOBasedOn, "BSDON")
                Case "CBOTaskType"
                    FnFillcombo(CBOTaskType, "TSKTY")
                Case "CBOCompFnRtnType"
                    FnFillcombo(CBOCompFnRtnType, "DATTYP")
                Case "CBOPrmType"
                    FnFillcombo(CBOPrmType, "DATTYP")
            End Select
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves a pending dynamic-toolbar change between the HdnDynTlBrChange hidden field and
    ''' ViewState("DynTlBar"), keyed on the toolbar mode in the text before the first "#". On a
    ''' normal pass, a change whose mode differs from ToolTxt is parked in ViewState and the field
    ''' is cleared. On the error-message pass, a parked change is restored to the field once ToolTxt
    ''' is back on that mode.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrArray() As String
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    StrArray = Strings.Split(HdnDynTlBrChange.Value, "#")
                    If Not StrArray(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "" in this late-bound comparison, so
                ' nothing is restored.
                If ViewState("DynTlBar") <> "" Then
                    StrArray = Strings.Split(ViewState("DynTlBar"), "#")
                    If StrArray(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds a DropDownList from the component's list for strPurpose while keeping the user's
    ''' current choice. It remembers the selected value, clears the list, and adds "&lt;Select&gt;"
    ''' with an empty value first. It then appends the rows and re-selects the old value if that
    ''' value is still present.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim dsGetlst As DataSet
            Dim intTotalRecords As Integer
            Dim intcount As Integer
            Dim dttable As DataTable
            Dim strText As String = "<Select>"
            Dim strValue As String = ""
            ' The timestamp is stamped into the entity variables before they are serialised for
            ' the list request.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsGetlst = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                strText = ctrlName.SelectedItem.Text
                strValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsGetlst.Tables.Count > 0 Then
                dttable = dsGetlst.Tables(0)
                If dttable.Rows.Count > 0 Then
                    intTotalRecords = dttable.Rows.Count - 1
                    For intcount = 0 To intTotalRecords
                        ' With two or more columns, column 0 is the display text and column 1 is
                        ' the value. With a single column, column 0 serves as both.
                        If dttable.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dttable.Rows(intcount)(0), dttable.Rows(intcount)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dttable.Rows(intcount)(0), dttable.Rows(intcount)(0)))
                        End If
                    Next
                End If
                dttable = Nothing
            End If
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Field 3, when present, becomes the task ID, and field 2
    ''' chooses the toolbar mode. For fields [a, b, "E", "T01"], TXTTaskId becomes "T01" and toolbar
    ''' action "E" runs.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrVar() As String
            StrVar = Strings.Split(KeyWords, StrSeperator)
            ' Only index 3 has a case, so fields after the fourth are ignored.
            For c As Integer = 3 To StrVar.Length - 1
                Select Case c
                    Case 3
                        TXTTaskId.Text = StrVar(3).ToString
                End Select
            Next
            If StrVar.Length > 2 Then
                Select Case StrVar(2)
                    ' Mode "C" is kept in ToolTxt, but the toolbar action is run as "M".
                    Case "C"
                        ToolTxt.Value = StrVar(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrVar(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three fields, ToolTxt is set to "Z" but no toolbar action is run.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves the first character of the operation tag as Session("ParentPgAction"). The tag comes
    ''' from ViewState("OprtnTagTemp") when that holds a value, and from evOprtnTag otherwise. A
    ''' leading "G" is stored as "N"; for example, "GX" gives "N" and "M1" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            ' An empty string compares equal to Nothing here, so an empty ViewState value also
            ' falls back to evOprtnTag.
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Strings.Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Strings.Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Strings.Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Strings.Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reverses FnAsgnSessionVar. It puts the saved parent action back into ToolTxt and evOprtnTag,
    ''' then refreshes dsFlds from the controls so the next request carries both.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the screen into dsFlds and stamps the time. It then sends the serialised state,
    ''' together with blnAllowOverride, to FnSetToDB. The reply's second element is XML that is
    ''' parsed back into ColnEntVar and dsFlds; the first element is returned. FnExecuteTask runs
    ''' last, after the returned state is in place.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            ' This must come first so that the outgoing XML holds the current control values
            ' rather than those from the previous round trip.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Uses the same fetch sequence as FnSaveValues, but calls FnFetchFrmDB with no override flag.
    ''' The reply's first element is returned and its XML replaces the current ColnEntVar and dsFlds
    ''' contents.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This body is identical to FnRetValues, so what is fetched depends only on the state already
    ''' held in ColnEntVar and dsFlds when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This is the same FnFetchFrmDB round trip as FnRetValues, and its result likewise depends
    ''' only on the entity variables and dataset prepared before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This is the same FnFetchFrmDB round trip as FnRetValues. It returns the first reply element
    ''' after merging the reply XML into the page state.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence as the fetch methods, but calls FnDeleteFrmDB. The reply XML still
    ''' refreshes ColnEntVar and dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Business logic implementation
            Dim VarArray() As String
            'Calling the Component
            VarArray = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(VarArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = VarArray(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces dsFlds with a new dataset named DETAIL holding five tables, each with exactly one
    ''' row. FnAssignToDataset and FnOMTaskGroupsProp address these tables by name.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New DataSet()
            Dim dtrow As DataRow
            Dim dtColumn As DataColumnCollection
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("FAS_tTaskEntity")
            dtrow = dsFlds.Tables("FAS_tTaskEntity").NewRow()
            ' The row is added before the columns exist. Columns added afterwards give it DBNull
            ' in every field until FnAssignToDataset writes values.
            dsFlds.Tables("FAS_tTaskEntity").Rows.Add(dtrow)
            dtColumn = dsFlds.Tables("FAS_tTaskEntity").Columns
            With dtColumn
                .Add("TaskId", Type.GetType("System.String"))
                .Add("TaskName", Type.GetType("System.String"))
                .Add("BasedOn", Type.GetType("System.String"))
                .Add("TaskType", Type.GetType("System.String"))
                .Add("QryTxt", Type.GetType("System.String"))
                .Add("Path", Type.GetType("System.String"))
                .Add("CompName", Type.GetType("System.String"))
                .Add("CompNameSpace", Type.GetType("System.String"))
                .Add("CompClass", Type.GetType("System.String"))
                .Add("CompFnName", Type.GetType("System.String"))
                .Add("CompFnRtnType", Type.GetType("System.String"))
            End With
            dtColumn = Nothing
            dsFlds.Tables.Add("TBLCONTROL")
            dtrow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dtrow)
            dtColumn = dsFlds.Tables("TBLCONTROL").Columns
            With dtColumn
                .Add("ParamDet_GrdXml", Type.GetType("System.String"))
                .Add("ParamDet_TotXml", Type.GetType("System.String"))
                .Add("ParamDet_DelRows", Type.GetType("System.String"))
                ' This record count is the only non-string column in the dataset.
                .Add("ParamDet_GridRecCnt", Type.GetType("System.Int32"))
                .Add("OprBrID", Type.GetType("System.String"))
            End With
            dtColumn = Nothing
            dsFlds.Tables.Add("FAS_tTaskPrmEntity")
            dtrow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
            dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(dtrow)
            dtColumn = dsFlds.Tables("FAS_tTaskPrmEntity").Columns
            With dtColumn
                .Add("PrmName", Type.GetType("System.String"))
                .Add("PrmType", Type.GetType("System.String"))
                .Add("OptionalPrm", Type.GetType("System.String"))
                .Add("OutputPrm", Type.GetType("System.String"))
                .Add("PrmId", Type.GetType("System.String"))
            End With
            dtColumn = Nothing
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dtrow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtrow)
            dtColumn = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dtColumn
                .Add("HDU_PK_ID", Type.GetType("System.String"))
            End With
            dtColumn = Nothing
            dsFlds.Tables.Add("TBLOMTASK")
            dtrow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dtrow)
            dtColumn = dsFlds.Tables("TBLOMTASK").Columns
            With dtColumn
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
            dtColumn = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Writes the controls into row 0 of each table, adding a row first if a table has become
    ''' empty. This requires that FnInitDataset has already created dsFlds with these table names.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            If dsFlds.Tables("FAS_tTaskEntity").Rows.Count <= 0 Then
                Dim dtRow1 As DataRow = dsFlds.Tables("FAS_tTaskEntity").NewRow()
                dsFlds.Tables("FAS_tTaskEntity").Rows.Add(dtRow1)
            End If
            Dim drowTask As DataRow
            drowTask = dsFlds.Tables("FAS_tTaskEntity").Rows(0)
            With drowTask
                .Item("TaskId") = TXTTaskId.Text
                .Item("TaskName") = TXTTaskName.Text
                ' SelectedItem is read without a Nothing check. After FnFillcombo the list always
                ' holds at least "<Select>", and a DropDownList then reports its first item, so an
                ' unchosen combo stores "".
                .Item("BasedOn") = CBOBasedOn.SelectedItem.Value
                .Item("TaskType") = CBOTaskType.SelectedItem.Value
                .Item("QryTxt") = TXTQryTxt.Text
                .Item("Path") = TXTPath.Text
                .Item("CompName") = TXTCompName.Text
                .Item("CompNameSpace") = TXTCompNameSpace.Text
                .Item("CompClass") = TXTCompClass.Text
                .Item("CompFnName") = TXTCompFnName.Text
                .Item("CompFnRtnType") = CBOCompFnRtnType.SelectedItem.Value
            End With
            drowTask = Nothing
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim dtRow2 As DataRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(dtRow2)
            End If
            Dim drowCtrl As DataRow
            drowCtrl = dsFlds.Tables("TBLCONTROL").Rows(0)
            With drowCtrl
                ' The parameter grid is stored as its grid XML, total XML, deleted rows and record
                ' count, so the component receives the whole grid in one row.
                .Item("ParamDet_GrdXml") = GRDParamDet.GetGridXml
                .Item("ParamDet_TotXml") = GRDParamDet.GetTotXml
                .Item("ParamDet_DelRows") = GRDParamDet.GetDelRows
                .Item("ParamDet_GridRecCnt") = GRDParamDet.GetRecCnt
                .Item("OprBrID") = HDNOprBrID.Value
            End With
            drowCtrl = Nothing
            If dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Count <= 0 Then
                Dim dtRow3 As DataRow = dsFlds.Tables("FAS_tTaskPrmEntity").NewRow()
                dsFlds.Tables("FAS_tTaskPrmEntity").Rows.Add(dtRow3)
            End If
            Dim drowPrmValues As DataRow
            drowPrmValues = dsFlds.Tables("FAS_tTaskPrmEntity").Rows(0)
            With drowPrmValues
                .Item("PrmName") = TXTPrmName.Text
                .Item("PrmType") = CBOPrmType.SelectedItem.Value
                .Item("OptionalPrm") = FnRtnBlnValue(CHKOptionalPrm)
                .Item("OutputPrm") = FnRtnBlnValue(CHKOutputPrm)
                .Item("PrmId") = HDNPrmId.Value
            End With
            drowPrmValues = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim dtRow4 As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dtRow4)
            End If
            Dim drowhdu_pk_id As DataRow
            drowhdu_pk_id = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            With drowhdu_pk_id
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            End With
            drowhdu_pk_id = Nothing
            ' TBLOMTASK only needs one row to exist here. Its contents are left to
            ' ProcClearOMTaskDS.
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim dtRow As DataRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(dtRow)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
