' The page class converts check boxes to and from "Y"/"N" flags, cleans database values, and
' drives a form whose fields live in the single-row tables of the dsFlds DataSet that
' FnInitDataset builds. Each save, fetch or delete copies the controls into dsFlds, stamps the
' time, serializes ColnEntVar and dsFlds into an XML message for objOMan, reads the returned XML
' back into both, and then runs FnExecuteTask. TBLOMTASK rows become client script calls that set
' control state, and any focus target is kept in ViewState. The parent toolbar and this page pass
' state through Session keys, some built from a hidden-field prefix, and through ViewState entries
' that last across postbacks.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Xml
Imports System.Web.HttpUtility
Imports System.Globalization.CultureInfo

Namespace WELNONO
Partial Public Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Ctrl is a late-bound Object, so any control with a Checked property works, and a control
    ''' without one fails with a late-binding exception that is rethrown unchanged.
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
    ''' This is the reverse of FnRtnBlnValue, but only an exact "Y" checks the box, so "y", "N", an
    ''' empty string or Nothing all leave it unchecked.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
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
    ''' Gives DBNull a default for its type name ("" for String, 0 for the integer and Double
    ''' names), then removes line breaks and trims, so the result is text. For example, DBNull with
    ''' "Int32" becomes 0 and is returned as "0". Type names are trimmed and compared
    ''' case-insensitively, so " int32 " matches, and any other name leaves the value as it is.
    ''' </summary>
    Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
                Case UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            ' CR-LF pairs are removed first, then any single CR or LF, so "A" CR LF "B" CR "C"
            ' becomes "ABC".
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A missing CHILD value gives False, "YES" gives True and "NO" gives False, while any other
    ''' value leaves IsChildPage as it was. The result is copied to ViewState so later postbacks can
    ''' read it.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
    'The following function will handle the buttons clicked in the parent page toolbar
    Private Function FnGetItAction()
        Try
            Dim StrCtrlHdnFldValue As String
            ' Part 2 of the hidden page value is the prefix for the Session keys that the parent
            ' page fills for this page.
            StrCtrlHdnFldValue = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            ' Both the toolbar action key and the CALLED key must be present. The action is
            ' written as the operation tag before the key fields are restored, because restoring
            ' them runs a toolbar action.
            If Not Session(StrCtrlHdnFldValue & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrCtrlHdnFldValue & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrCtrlHdnFldValue & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrCtrlHdnFldValue & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) script line per TBLOMTASK row with a non-empty CTLID, with
    ''' the flags lowercased and each line ending in vbCrLf. For example, CTLID "TXTBrID" with
    ''' ENABLE "True" gives "FnTaskGroupsProp('TXTBrID','true',...)". A row with an empty CTLID is
    ''' skipped, including its focus target. When several rows name a focus control, the last one
    ''' stays in ViewState. If no row qualifies, the result is Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim strOMTaskGroup, CtlId As String
            Dim bOmEnable, bOmVisible, bOmReadOnly, bOmRowHide, bOmClearCtl, StrOmFocusCtrl As String
            For count As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1 Step 1
                With dsFlds.Tables("TBLOMTASK").Rows(count)
                    CtlId = ""
                    CtlId = Trim(FnChkDBNull(.Item("CTLID"), "String"))
                    bOmEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))
                    bOmVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))
                    bOmReadOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))
                    bOmRowHide = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))
                    bOmClearCtl = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))
                    StrOmFocusCtrl = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))

                    If Not CtlId = "" Then
                        strOMTaskGroup = strOMTaskGroup & "FnTaskGroupsProp('" & CtlId & "','" & bOmEnable _
                        & "','" & bOmVisible & "','" & bOmReadOnly & "','" & bOmRowHide & "','" & bOmClearCtl & "')" & vbCrLf

                        If Not StrOmFocusCtrl = "" Then
                            Me.ViewState("FocusToCtrl") = StrOmFocusCtrl
                            SetFocus(StrOmFocusCtrl)
                        End If
                    End If
                End With
            Next
            Return strOMTaskGroup
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' An empty or Nothing script is ignored, because in Visual Basic Nothing = "" is True. The
    ''' script is saved to ViewState in both branches, and the second argument tells
    ''' ProcRegStartOMTask whether the "OMTask" startup script is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTask As String
            strOMTask = FnOMTaskGroupsProp(dsFlds)
            If Not (strOMTask = "") Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    Me.ViewState("OMTaskGroup") = strOMTask 'Enables onchange event script after initial client call back
                    ProcRegStartOMTask(strOMTask, False)
                Else
                    Me.ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the Table node whose PageCtlName equals StrName exactly, overwrites its first
    ''' PageCtlCaption with ResValue and returns ResValue. The document is changed in place. If
    ''' ResValue is Nothing or empty, or no node or caption is found, strCaptn is returned
    ''' unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnAsgn As Boolean
        Dim objNodeList As XmlNodeList
        Dim Node As XmlNode
        Dim strSearchString As String
        Try
            blnAsgn = False
            If ResValue <> Nothing Then
                strSearchString = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Node = xmlDoc.SelectSingleNode(strSearchString)
                If Not IsNothing(Node) Then
                    objNodeList = Node.ParentNode.SelectNodes("PageCtlCaption")
                    If (objNodeList.Count > 0) Then
                        objNodeList.Item(0).InnerText = ResValue
                        blnAsgn = True
                    End If
                End If
            End If
            If blnAsgn = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. For example, "BrID|001,Freq|D" sets
    ''' Session("BrID") to "001" and Session("Freq") to "D". Empty entries, pairs without "|" and
    ''' pairs with an empty name are ignored, and parts after the second are dropped, so "A|1|2"
    ''' stores "1".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim arNVPair() As String
            Dim NVpair() As String
            Dim i As Integer
            If FnRtnColValue("evOMSessionValue") <> "" Then
                arNVPair = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For i = 0 To arNVPair.Length - 1 Step 1
                    If arNVPair(i) <> "" Then
                        ReDim NVpair(2)
                        NVpair = FnSplit(arNVPair(i), "|")
                        If NVpair.Length > 1 AndAlso NVpair(0) <> "" Then
                            Session(NVpair(0)) = NVpair(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This uses the Visual Basic Split function, so an empty string gives a one-element array
    ''' holding "", not an empty array.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only CBOFreq has a task here, which refills it from the "FREQ" list, and every other ID does
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOFreq"
                    FnFillcombo(Me.CBOFreq, "FREQ")
            End Select
        Catch
            Throw
        End Try
    End Function

    'This function will copy the enable procedure to modify if tool bar actions M and C are performed
    'This is to retain the client call back across postbacks
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        ' HdnDynTlBrChange holds a "#"-separated value whose first part is a toolbar action code.
        ' On a normal call, a value whose action differs from ToolTxt is moved to ViewState and
        ' the hidden field is cleared. On the error-message path, a stored value whose action
        ' equals ToolTxt is sent back once through the hidden field and removed from ViewState.
        Try
            Dim strDynBar() As String
            Dim strDynBarFrmVW() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    strDynBar = Split(HdnDynTlBrChange.Value, "#")
                    ' When the stored action equals the current one, nothing moves and the hidden
                    ' field keeps its value.
                    If strDynBar(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then 'If this field is not blank means that this page is being shown immadiatley after the tool bar action for which client script was run
                    strDynBarFrmVW = Split(ViewState("DynTlBar"), "#")
                    If strDynBarFrmVW(0) = ToolTxt.Value Then
                        'Sending the viewstate value again back to the browser so that they can be added to viewstate in the browser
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
    ''' The list for strPurpose comes from objOMan, which receives the current serialized message
    ''' with a fresh timestamp, and the returned XML is turned into a DataSet. Rows fill the list
    ''' after a leading "&lt;Select&gt;" item with an empty value. With two or more columns, column
    ''' 0 is the text and column 1 the value. With one column, column 0 is used for both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim objDs As DataSet
            Dim objdt As DataTable
            Dim intCount As Integer
            Dim StrText As String = "<Select>"
            Dim StrValID As String = ""

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            objDs = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The old selected value is kept before the items are cleared, so it can be selected
            ' again after the rebuild.
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrText = ctrlName.SelectedItem.Text
                StrValID = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If objDs.Tables.Count > 0 Then
                objdt = objDs.Tables(0)
                If objdt.Rows.Count > 0 Then
                    For intCount = 0 To objdt.Rows.Count - 1 Step 1
                        If objdt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(objdt.Rows(intCount).Item(0), objdt.Rows(intCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(objdt.Rows(intCount).Item(0), objdt.Rows(intCount).Item(0)))
                        End If
                    Next
                End If
                objdt = Nothing
            End If
            ' The old selection is restored only if its value is still in the new list, and
            ' otherwise no item is set as selected here.
            If Not ctrlName.Items.FindByValue(FnChkDBNull(StrValID, "String")) Is Nothing Then ctrlName.Items.FindByValue(FnChkDBNull(StrValID, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' KeyWords split on StrSeperator gives the action at index 2, branch ID at 3, business date at
    ''' 4 and frequency at 5, and any later parts are ignored. Because the loop starts at 3, missing
    ''' trailing parts leave their controls unchanged. Action "C" is stored as "C" but runs toolbar
    ''' action "M", an empty action becomes "Z", and any other action is run as it stands.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim arrList() As String = Split(KeyWords, StrSeperator)
            Dim count As Integer
            For count = 3 To arrList.Length - 1
                Select Case count
                    Case 3
                        Me.TXTBrID.Text = arrList(3).ToString
                    Case 4
                        LBLBusnsDt.Text = arrList(4).ToString
                    Case 5
                        ' The selection is cleared first, so a frequency not in the list leaves no
                        ' item selected.
                        CBOFreq.ClearSelection()
                        If Not CBOFreq.Items.FindByValue(arrList(5).ToString) Is Nothing Then CBOFreq.Items.FindByValue(arrList(5).ToString).Selected = True
                End Select
            Next
            If arrList.Length > 2 Then
                Select Case arrList(2)
                    Case "C"
                        ToolTxt.Value = arrList(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrList(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts the page is set to "Z" without running any toolbar
                ' action.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first character of the operation tag in Session("ParentPgAction"), using
    ''' ViewState("OprtnTagTemp") when it is set and evOprtnTag otherwise, with "G" mapped to "N".
    ''' For example, "GX" gives "N" and "M1" gives "M". An empty ViewState string counts as Nothing
    ''' and falls through to evOprtnTag.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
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
    ''' Reverses FnAsgnSessionVar: the saved action goes back into ToolTxt and the operation tag
    ''' before the controls are copied into dsFlds.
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
    ''' The order matters. Controls go into dsFlds before serializing, element 1 of the result is
    ''' XML read back into ColnEntVar and dsFlds, element 0 is returned, and FnExecuteTask runs last
    ''' on the refreshed data.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim arrRtn(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim arrRtn(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The body matches FnRetValues, so what is fetched depends only on the values already in
    ''' ColnEntVar and dsFlds before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim arrRtn(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues, with the result taken from element 0 and dsFlds
    ''' refreshed from element 1.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Dim arrRtn(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same fetch sequence again, and any difference comes from the state set before the call.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Dim arrRtn(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues but through FnDeleteFrmDB.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Dim arrRtn(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrRtn = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrRtn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrRtn(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds a DataSet named DETAIL with three tables of string columns, each holding one row.
    ''' Each row is added before its columns, so every field starts as DBNull. For example, the
    ''' first TBLOMTASK row has a DBNull CTLID, which FnChkDBNull turns into "", so
    ''' FnOMTaskGroupsProp skips it.
    ''' </summary>
    Public Function FnInitDataset()
        Dim objDR As DataRow
        Dim objColl As DataColumnCollection
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"
            dsFlds.Tables.Add("TBLCONTROL")
            objDR = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(objDR)
            objColl = dsFlds.Tables("TBLCONTROL").Columns
            With objColl
                .Add("DBrID", Type.GetType("System.String"))
                .Add("BrID", Type.GetType("System.String"))
                .Add("BusnsDt", Type.GetType("System.String"))
                .Add("Freq", Type.GetType("System.String"))
                .Add("OprBrID", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            objDR = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objDR)
            objColl = dsFlds.Tables("TBLCONTROLDEF").Columns
            With objColl
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            objDR = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(objDR)
            objColl = dsFlds.Tables("TBLOMTASK").Columns
            With objColl
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
