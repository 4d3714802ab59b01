' Code-behind for a page that keeps a four-part page key in a hidden field, turns task-group rows
' into client script calls, fills dropdowns from server list items, and runs record operations by
' round-tripping ColnEntVar and dsFlds as XML through objOMan. Most methods share state through
' hidden fields, ViewState and Session entries whose names are prefixed by the key's SCR part.
' FnInitScrSessions must run before FnGetItAction, which reads that part back. Each save, fetch or
' delete reloads the dataset from the reply and then calls FnExecuteTask.
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Linq
Imports System.DateTime
Imports TTSelector
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

#Region "Page Functions"
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part comes from the query string when
    ''' it is present, otherwise from the same position of the posted-back value, so postbacks
    ''' without a query string keep the key. For example, query MID=5 with an old value "4|X|P|AC"
    ''' gives "5|X|P|AC".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' Captured before the field is overwritten, because every fallback below reads from
            ' the old value.
            Dim StrBfrTxt As String = HdnPageQryStrVal.Value


            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrBfrTxt, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrBfrTxt, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrBfrTxt, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' No separator after the last part, so the key always has exactly four
                ' pipe-separated parts.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrBfrTxt, 4)
            End If

            ' HdnStrTag is only overwritten when the ACR part is non-empty; otherwise it keeps its
            ' earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Late-bound, so it accepts any object with a Checked property. It returns "Y" only when
    ''' Checked is True, and "N" otherwise.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            End If
            Return "N"
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Inverse of FnRtnBlnValue: only exactly "Y" checks the control, and any other value,
    ''' including "y", unchecks it.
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
    ''' DBNull becomes "" for "String" or 0 for the numeric type names, matched ignoring case and
    ''' surrounding spaces. All CR and LF characters are then removed and the result trimmed, so the
    ''' return is text, e.g. DBNull with "Int32" gives "0".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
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
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' With CHILD absent the flag becomes False, while any value other than YES or NO leaves
    ''' IsChildPage unchanged. The result is stored in ViewState for later postbacks.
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
    ''' <summary>
    ''' Acts only when the parent stored both a toolbar action and a CALLED key string under the
    ''' SCR-prefixed session names. The action becomes evOprtnTag and the key string is unpacked by
    ''' ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim Strkey As String
            Strkey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Strkey & "PrntTlBarAXN") IsNot Nothing Then
                If Session(Strkey & "CALLED") IsNot Nothing Then
                    ' Set the value of Operation Tag from the parent session variable
                    FnChangeColValues("evOprtnTag", CStr(Session(Strkey & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(Strkey & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Each TBLOMTASK row with a non-empty CTLID adds one line
    ''' FnTaskGroupsProp('id','enable','visible','readonly','rowhide','clear'). The flags are
    ''' lower-cased but the control id is not, e.g. CTLID=TXTA, ENABLE=Y gives
    ''' FnTaskGroupsProp('TXTA','y',...). If no row qualifies, StrBuffer stays Nothing, which
    ''' compares equal to "" in the caller.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrBuffer As String
            Dim inti As Integer
            Dim StrVISIBLE As String
            Dim StrREADONLY As String
            Dim strENABLE As String
            Dim StrCLEARCTL As String
            Dim StrFOCUSTOCTRL As String
            Dim StrCtlName As String
            Dim StrROWHIDE As String


            For inti = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim drFlds As DataRow = dsFlds.Tables("TBLOMTASK").Rows(inti)
                StrCtlName = ""
                StrCtlName = Trim(FnChkDBNull(drFlds("CTLID"), "String"))
                strENABLE = LCase(Trim(FnChkDBNull(drFlds("ENABLE"), "String")))
                StrVISIBLE = LCase(Trim(FnChkDBNull(drFlds("VISIBLE"), "String")))
                StrREADONLY = LCase(Trim(FnChkDBNull(drFlds("READONLY"), "String")))
                StrROWHIDE = LCase(Trim(FnChkDBNull(drFlds("ROWHIDE"), "String")))
                StrCLEARCTL = LCase(Trim(FnChkDBNull(drFlds("CLEARCTL"), "String")))
                StrFOCUSTOCTRL = Trim(FnChkDBNull(drFlds("FOCUSTOCTRL"), "String"))
                If StrCtlName <> "" Then
                    StrBuffer = StrBuffer & "FnTaskGroupsProp('" & StrCtlName & "','" & strENABLE & "','" & StrVISIBLE & "','" & StrREADONLY & "','" & StrROWHIDE & "','" & StrCLEARCTL & "')" & vbCrLf
                    ' Rows are processed in order, so the last row with a FOCUSTOCTRL value is the
                    ' one left in ViewState("FocusToCtrl").
                    If StrFOCUSTOCTRL <> "" Then
                        ViewState("FocusToCtrl") = StrFOCUSTOCTRL
                        SetFocus(StrFOCUSTOCTRL)
                    End If
                End If
                drFlds = Nothing
            Next
            Return StrBuffer
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The script is always kept in ViewState("OMTaskGroup"). The second argument tells
    ''' ProcRegStartOMTask whether a startup script keyed "OMTask" is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTask As String = FnOMTaskGroupsProp(dsFlds)
            If strOMTask <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, False)
                Else
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The caption node in xmlDoc is replaced, and ResValue returned, only when ResValue is
    ''' non-empty and a DETAIL/Table row named StrName has a PageCtlCaption. In every other case
    ''' strCaptn comes back unchanged. The string comparison with Nothing treats "" as Nothing, so
    ''' an empty resource never replaces a caption.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnIsCaptnChng As Boolean
            Dim xmlCptnList As XmlNodeList
            Dim xmlNode As XmlNode
            Dim strLst As String
            blnIsCaptnChng = False
            If ResValue <> Nothing Then
                strLst = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(strLst)
                If Not IsNothing((xmlNode)) Then
                    xmlCptnList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCptnList.Count > 0 Then
                        xmlCptnList.Item(0).InnerText = ResValue
                        blnIsCaptnChng = True
                    End If
                End If
            End If
            If blnIsCaptnChng Then
                Return ResValue
            End If
            Return strCaptn
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' evOMSessionValue holds comma-separated "key|value" pairs, and each pair with a non-empty key
    ''' and a value part sets Session(key). For example, "A|1,|2,B" sets only Session("A")="1". In
    ''' "C|x|y" only "x" is stored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim StrArSess() As String
            Dim StrArOupt() As String
            Dim i As Integer
            Dim Cnt As Integer
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrArSess = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Cnt = StrArSess.Length - 1
                For i = 0 To Cnt
                    If StrArSess(i) <> "" Then
                        ReDim StrArOupt(2)
                        StrArOupt = FnSplit(StrArSess(i), "|")
                        If StrArOupt.Length > 1 AndAlso StrArOupt(0) <> "" Then
                            Session(StrArOupt(0)) = StrArOupt(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wraps Microsoft.VisualBasic Split, which matches the separator literally and yields an empty
    ''' element between adjacent separators; callers skip those elements.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refills only the two known dropdowns, each with its own list purpose; any other control id
    ''' does nothing.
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
    ''' Moves a pending toolbar change between HdnDynTlBrChange and ViewState("DynTlBar") by
    ''' comparing its first '#' part with ToolTxt. Normally, a change for a different mode is parked
    ''' in ViewState and the hidden field is cleared. On the error path, a parked change whose mode
    ''' now equals ToolTxt is put back, e.g. "M#..." parked while ToolTxt is "N" and restored once
    ''' ToolTxt returns to "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim ArStr() As String = Split(HdnDynTlBrChange.Value, "#")
                    If ArStr(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim ArStr() As String = Split(ViewState("DynTlBar"), "#")
                    If ArStr(0) = ToolTxt.Value Then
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
    ''' Remembers the current selection, then rebuilds the list with a leading "&lt;Select&gt;"
    ''' entry of value "". Rows from the first returned table follow, with text from column 0 and
    ''' value from column 1, or from column 0 when the table has a single column. evDateTime is
    ''' stamped before the request is serialised.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim strSelectedValue As String = ""
            Dim strtext As String = "<Select>"
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim DSOM As DataSet = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                strtext = ctrlName.SelectedItem.Text
                strSelectedValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem("<Select>", ""))
            If DSOM.Tables.Count > 0 Then
                Dim DtTbl As DataTable = DSOM.Tables(0)
                If DtTbl.Rows.Count > 0 Then
                    Dim Cnt As Integer
                    For Cnt = 0 To DtTbl.Rows.Count - 1
                        If DtTbl.Columns.Count > 1 Then
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(DtTbl.Rows(Cnt)(0), DtTbl.Rows(Cnt)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(DtTbl.Rows(Cnt)(0), DtTbl.Rows(Cnt)(0)))
                        End If
                    Next
                End If
                DtTbl = Nothing
            End If
            ' If the old value is no longer in the list, nothing is selected explicitly and the
            ' leading "<Select>" entry shows.
            Dim selItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String"))
            If selItem IsNot Nothing Then
                selItem.Selected = True
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Command Button coding"
    ''' <summary>
    ''' KeyWords is split on StrSeperator, and positions 3 to 5, when present, fill the IBT number,
    ''' the transaction id and the business date. Position 2 sets the mode: "C" becomes "M", empty
    ''' becomes "Z", and any other value is used as is. Fewer than three parts give "Z". For
    ''' example, parts a,b,C,7 set HDNIBTNo to 7 and ToolTxt to "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim i As Integer
            Dim Cnt As Integer
            Dim strArKey() As String
            strArKey = Split(KeyWords, StrSeperator)
            Cnt = strArKey.Length - 1
            For i = 3 To Cnt
                Select Case i
                    Case 3
                        HDNIBTNo.value = strArKey(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = strArKey(4).ToString()
                    Case 5
                        LBLBusnDt.text = strArKey(5).ToString()
                End Select
            Next
            If strArKey.Length > 2 Then
                Select Case strArKey(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = strArKey(2)
                End Select
                ' A primary key left in the session shows BtnParent and replays the toolbar
                ' action. It is then cleared so a later call cannot reuse it, but only on this
                ' branch.
                If Session("PRIMARYKEY") IsNot Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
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
    ''' Saves the first letter of the pending operation tag into Session("ParentPgAction"),
    ''' preferring ViewState("OprtnTagTemp") over evOprtnTag and mapping "G" to "N". For example, a
    ''' tag starting with G stores "N" and one starting with M stores "M". FnRetSessionVar reads
    ''' this value back.
    ''' </summary>
    Public Function FnAsgnSessionVar() As Object
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(CStr(ViewState("OprtnTagTemp")), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(ViewState("OprtnTagTemp")), 1)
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
    ''' View-type screens always get "V"; other screens get the action saved by FnAsgnSessionVar.
    ''' The result is copied into evOprtnTag and the dataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Shared pattern: push control values into dsFlds, stamp evDateTime, serialise ColnEntVar and
    ''' dsFlds to XML, and call objOMan. Reply element 1 is parsed back into ColnEntVar and dsFlds,
    ''' element 0 is returned, and FnExecuteTask(False) runs only after the data is reloaded. The
    ''' reply must have at least two elements, or indexing it throws.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Fetch counterpart using FnFetchFrmDB. This method, FnGetUnauthorised, FnGetHistoryValues and
    ''' FnGetDraftValues have identical bodies, so any difference in what they return comes from the
    ''' entity values set before the call.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same round trip as FnSaveValues, but through FnDeleteFrmDB, so the dataset reflects the
    ''' server's reply after the delete.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strMsg() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region 'Command Button coding

End Class
End Namespace
