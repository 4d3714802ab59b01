' Code-behind for an ASP.NET page that edits a transaction form and keeps its state across
' postbacks in a hidden query-string field, ViewState and Session. On load-type paths it rebuilds
' HdnPageQryStrVal from the query string or from the value posted back. It reads the child-page
' flag and restores key fields and toolbar mode from Session entries prefixed by the SCR part of
' that field. Control behaviour rows from a dataset are turned into client script. The save, fetch
' and delete methods share one sequence: FnAssignToDataset, stamp evDateTime, send the serialized
' XML to objOMan, feed element 1 of the reply back through objXmlMsg, return element 0, then call
' FnExecuteTask(False).
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Xml = System.Xml

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four parts in the order MID, SCR, MPT, ACR, separated by "|".
    ''' Each query-string value takes priority. Otherwise the part FnRetPageHdnVal extracts from the
    ''' previously posted value at the same position (1 to 4) is kept, so values from the first
    ''' request survive later postbacks that carry no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value must be captured before the hidden field is overwritten below, because
            ' every fallback reads from it.
            Dim StrTemp As String = HdnPageQryStrVal.Value()

            ' In VB a missing key yields Nothing, and Nothing compares equal to "", so a missing
            ' parameter and an empty one both take the fallback branch.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTemp, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' The fourth part gets no trailing "|", so the finished value has exactly three
                ' separators.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTemp, 4)
            End If
            ' HdnStrTag is only replaced when the fourth part is non-empty, so an earlier tag is
            ' kept otherwise.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Late-bound, so any control exposing a Checked property works. Checked maps to "Y" and
    ''' unchecked to "N", which is the format FnSetBlnValue reads back.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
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
    ''' Only the exact string "Y" checks the control; "y", "", or any other value unchecks it.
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
    ''' A DBNull becomes "" for the type name String and 0 for Int16, Int32, Int64 or Double; the
    ''' type name is matched trimmed and case-insensitively. Line breaks are then removed and the
    ''' result trimmed, so "  ab" &amp; vbCrLf &amp; "cd " returns "abcd".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' The CR+LF pair is removed first, then any lone CR or LF left over.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' CHILD=YES sets IsChildPage True, and CHILD=NO or no CHILD parameter sets it False. Any other
    ''' value leaves the current IsChildPage unchanged. The result is copied to ViewState for later
    ''' postbacks.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            Else
                If Request.QueryString("CHILD") = "YES" Then
                    IsChildPage = True
                ElseIf Request.QueryString("CHILD") = "NO" Then
                    IsChildPage = False
                End If
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetItAction()
        Try
            ' The SCR part of the hidden field prefixes the Session keys, so each screen reads
            ' only its own entries.
            Dim StrTemp As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrTemp & "PrntTlBarAXN") Is Nothing Then
                ' Both entries must exist. The parent toolbar action is written to evOprtnTag
                ' before the CALLED string is parsed, because ProcRetKeyFldValFrmSes may run
                ' toolbar actions from it.
                If Not Session(StrTemp & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrTemp & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(StrTemp & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) script call per TBLOMTASK row, each ending in vbCrLf, with
    ''' the enable, visible, readonly, row-hide and clear flags lower-cased. Rows with a blank CTLID
    ''' add nothing, and their focus target is ignored too. If no row qualifies, the result stays
    ''' Nothing, which callers see as "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim IntPtr As Integer
            Dim strEnable, strFocusCtrl, strReadOnly, strVisible, strCtlId, strHide, strSrNo, strControlCtrl As String
            Dim dtrOMTaskRow As DataRow
            For IntPtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dtrOMTaskRow = dsFlds.Tables("TBLOMTASK").Rows(IntPtr)
                strSrNo = ""
                strCtlId = Trim(FnChkDBNull(dtrOMTaskRow("CTLID"), "String"))
                strEnable = LCase(Trim(FnChkDBNull(dtrOMTaskRow("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(dtrOMTaskRow("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(dtrOMTaskRow("READONLY"), "String")))
                strHide = LCase(Trim(FnChkDBNull(dtrOMTaskRow("ROWHIDE"), "String")))
                strControlCtrl = LCase(Trim(FnChkDBNull(dtrOMTaskRow("CLEARCTL"), "String")))
                ' The focus control id keeps its case, unlike the flag columns above.
                strFocusCtrl = Trim(FnChkDBNull(dtrOMTaskRow("FOCUSTOCTRL"), "String"))
                If strCtlId <> "" Then
                    FnOMTaskGroupsProp += "FnTaskGroupsProp('" & strCtlId & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strHide & "','" & strControlCtrl & "')" & vbCrLf
                    If strFocusCtrl <> "" Then
                        ' When several rows name a focus control, each overwrites ViewState and
                        ' calls SetFocus again, so the last one wins.
                        ViewState("FocusToCtrl") = strFocusCtrl
                        SetFocus(strFocusCtrl)
                    End If
                End If
                dtrOMTaskRow = Nothing
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the generated script in ViewState in both branches. The second argument to
    ''' ProcRegStartOMTask only reports whether a startup script keyed "OMTask" is already
    ''' registered on the page.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTaskProp As String
            strOMTaskProp = FnOMTaskGroupsProp(dsFlds)
            If strOMTaskProp <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTaskProp
                    ProcRegStartOMTask(strOMTaskProp, False)
                Else
                    ViewState("OMTaskGroup") = strOMTaskProp
                    ProcRegStartOMTask(strOMTaskProp, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and replaces the text of its
    ''' first PageCtlCaption child with ResValue. It returns ResValue only when that replacement
    ''' happened; otherwise it returns strCaptn, so a missing row or caption leaves the caller's
    ''' text unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnRetVal As Boolean = False
            ' Comparing a string to Nothing treats "" as equal, so an empty ResValue is skipped
            ' just like Nothing.
            If ResValue <> Nothing Then
                Dim nodePageCaptn As Xml.XmlNode
                Dim strNodePath As String
                Dim nodListPageCaptn As Xml.XmlNodeList
                strNodePath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                nodePageCaptn = xmlDoc.SelectSingleNode(strNodePath)
                If Not IsNothing(nodePageCaptn) Then
                    nodListPageCaptn = nodePageCaptn.ParentNode.SelectNodes("PageCtlCaption")
                    If nodListPageCaptn.Count > 0 Then
                        nodListPageCaptn.Item(0).InnerText = ResValue
                        blnRetVal = True
                    End If
                End If
            End If
            If blnRetVal = True Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Expects evOMSessionValue as comma-separated "key|value" pairs. For example, "A|1,B|2" sets
    ''' Session("A") = "1" and Session("B") = "2". Empty entries, entries without "|", and entries
    ''' with an empty key are skipped; any parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim StrArr(), StrVal() As String
                Dim IntPtr, IntLen As Integer
                StrArr = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                IntLen = StrArr.Length - 1
                For IntPtr = 0 To IntLen
                    If Not StrArr(IntPtr) = "" Then
                        ReDim StrVal(2)
                        StrVal = FnSplit(StrArr(IntPtr), "|")
                        If StrVal.Length > 1 AndAlso StrVal(0) <> "" Then
                            Session(StrVal(0)) = StrVal(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Thin wrapper over VB Split. A non-empty string with no splitter yields a one-element array.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            FnSplit = Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Refills the transaction type and currency dropdowns from their list codes; any other control
    ''' id does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOTxnType"
                    FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    FnFillcombo(CBOTxnCyID, "CY")
            End Select
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' On the normal path, a pending toolbar string whose first "#" part differs from the current
    ''' ToolTxt mode is moved into ViewState and cleared from the hidden field. On the error path,
    ''' it is moved back only when its first part now equals ToolTxt. For example, "M#..." is parked
    ''' while ToolTxt is "A" and restored after an error with ToolTxt "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim DyTlBar() As String
            Dim DyTlBarVal() As String
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    DyTlBar = Split(HdnDynTlBrChange.Value, "#")
                    If DyTlBar(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "", so nothing is restored when no
                ' string was parked.
                If ViewState("DynTlBar") <> "" Then
                    DyTlBarVal = Split(CStr(ViewState("DynTlBar")), "#")
                    If DyTlBarVal(0) = ToolTxt.Value Then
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
    ''' Remembers the current selection, rebuilds the list with a leading "&lt;Select&gt;" item
    ''' whose value is empty, and reselects the remembered value if it is still in the new list.
    ''' With two or more columns, column 0 is the text and column 1 the value; with one column,
    ''' column 0 serves as both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim dstView As DataSet
            Dim Ctr As Integer
            Dim intLen As Integer
            Dim SelTextItem As String = "<Select>"
            Dim SelValueItem As String = ""
            Dim dtrCtrList As DataTable
            ' evDateTime is stamped before the request XML is serialized, as the date in
            ' Global_asax.DateFormat, two spaces, then the time of day.
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            ' The list request is built from ColnEntVar and dsFlds, and the XML that FnRtnListItem
            ' returns is converted to a DataSet.
            dstView = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                SelTextItem = ctrlName.SelectedItem.Text
                SelValueItem = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dstView.Tables.Count > 0 Then
                dtrCtrList = dstView.Tables(0)
                If dtrCtrList.Rows.Count > 0 Then
                    intLen = dtrCtrList.Rows.Count - 1
                    For Ctr = 0 To intLen
                        If dtrCtrList.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dtrCtrList.Rows(Ctr).Item(0), dtrCtrList.Rows(Ctr).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dtrCtrList.Rows(Ctr).Item(0), dtrCtrList.Rows(Ctr).Item(0)))
                        End If
                    Next
                End If
                dtrCtrList = Nothing
            End If

            ' With no earlier selection, the value is "" and matches the "<Select>" item, which is
            ' then selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(SelValueItem, "String"))) Then
                ctrlName.Items.FindByValue(FnChkDBNull(SelValueItem, "String")).Selected = True
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Parts 3, 4 and 5 fill the hidden key, the transaction id
    ''' box and the business-date label. The loop only visits indexes that exist, so a shorter
    ''' string leaves the later controls untouched.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrArr() As String
            Dim ArrLen, Ctr As Integer
            StrArr = Split(KeyWords, StrSeperator)
            ArrLen = StrArr.Length - 1
            For Ctr = 3 To ArrLen
                Select Case Ctr
                    Case 3
                        HDNIBTNo.Value = StrArr(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = StrArr(4).ToString()
                    Case 5
                        LBLBusnDt.Text = StrArr(5).ToString()
                End Select
            Next
            Dim tmpStrTag As String
            If StrArr.Length > 2 Then
                tmpStrTag = StrArr(2)
                ' Part 2 sets the toolbar mode: "C" becomes "M", "" becomes "Z", and anything else
                ' is copied as is. With three parts or fewer, the mode is "Z".
                Select Case tmpStrTag
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = StrArr(2)
                End Select
                ' A pending PRIMARYKEY shows the parent button and runs the toolbar action for the
                ' chosen mode.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                ' Cleared after reading so the key is applied only once and a later load does not
                ' reuse it.
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Publishes the first character of the pending operation tag to Session("ParentPgAction"),
    ''' preferring ViewState("OprtnTagTemp") over evOprtnTag. A leading "G" is published as "N".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If (Left(ViewState("OprtnTagTemp"), 1) = "G") Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If (Left(FnRtnColValue("evOprtnTag"), 1) = "G") Then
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
    ''' A screen of type "V" always gets mode "V"; otherwise the parent's action is read back from
    ''' Session. The mode is written to evOprtnTag before FnAssignToDataset runs.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = CStr(Session("ParentPgAction"))

            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' FnSetToDB must return at least two elements. Element 1 goes through FuncGetXMLString with
    ''' ColnEntVar, dsFlds and StrDetXmlSchema, and element 0 becomes the return value.
    ''' FnExecuteTask(False) runs only after that reply has been processed.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Body is identical to FnRetValues, so any difference in what is fetched has to come from
    ''' state set before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Also identical to FnRetValues; the state set before the call decides what is fetched.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical to FnRetValues apart from the name, again relying on state set before the call.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as FnSaveValues, but the request goes to FnDeleteFrmDB, which must also return
    ''' at least two elements.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format((Now.Date), Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim arrStrVal() As String
            arrStrVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrStrVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrStrVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
