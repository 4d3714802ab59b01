' Code-behind for a web page that keeps a pipe-delimited context string in a hidden field,
' converts between controls and stored values, builds client script from a task table, fills
' dropdowns from a list service and runs server round trips. Most work passes through shared
' state: HdnPageQryStrVal and ToolTxt on the page, ViewState and Session across requests, and
' dsFlds with ColnEntVar as the data sent to and returned by objOMan. The fetch, save and delete
' methods follow one sequence: copy the page into the dataset, stamp evDateTime, serialize to XML,
' call objOMan, parse the reply back, then call FnExecuteTask. FnAsgnSessionVar stores a parent
' action in Session that FnRetSessionVar later reads back, so the two must run in that order.
Option Explicit On
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.Security
Imports WELNONO.FAS.OM
Imports System.Data
Imports WELNONOFRW.FRW
Imports TTtext.FRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

#Region "Session Variable Initiation"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated parts: module, screen, parent toolbar type
    ''' and acronym. Each part is taken from its query string key when that key is non-empty.
    ''' Otherwise it comes from the same position of the field's value before this call, so a
    ''' postback without a query string keeps the earlier context.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim tmpPageQryStrVal As String
            ' The old value is captured first because the field is overwritten piece by piece
            ' below, and reading it later would return the partly built string.
            tmpPageQryStrVal = HdnPageQryStrVal.Value
            'ModuleID'
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(tmpPageQryStrVal, 1) & "|"
            End If
            'ScreenID'
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(tmpPageQryStrVal, 2) & "|"
            End If
            'Parent ToolBar in PageType'
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(tmpPageQryStrVal, 3) & "|"
            End If
            'Acronym
            If Request.QueryString("ACR") <> "" Then
                ' The acronym is the last part, so no trailing pipe is added after it.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(tmpPageQryStrVal, 4)
            End If

            ' HdnStrTag changes only when the acronym is non-empty, so a blank acronym leaves an
            ' earlier tag in place.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Boolean Check Box Related"
    ''' <summary>
    ''' Checked is read through a late-bound Object, so passing a control without that property
    ''' raises an error, which is rethrown.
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
    ''' Only the exact string "Y" checks the control; "y", "N", empty or any other value clears it.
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
#End Region

#Region "Check For DB Null"
    ''' <summary>
    ''' DBNull becomes "" for String and 0 for the numeric type names, with the type name trimmed
    ''' and compared case-insensitively. Line breaks are then removed and the result is trimmed. For
    ''' example, " AB" &amp; vbCrLf &amp; "C " returns "ABC".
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
            ' CRLF pairs are removed before the single characters, and the three passes together
            ' strip every CR and LF, wherever they appear.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Page Specific"

    ''' <summary>
    ''' Only CHILD=YES sets IsChildPage to True. A missing key sets it to False, while any other
    ''' value, such as "yes", leaves the previous value unchanged. The result is kept in ViewState
    ''' for postbacks.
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

    Private Function FnGetItAction()
        Try
            ' The screen ID, position 2 of the context string, is used as the prefix for this
            ' page's Session keys.
            Dim StrKey As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) 'Session Key
            If Not Session(StrKey & "PrntTlBarAXN") Is Nothing Then
                ' Both Session entries must exist. Only then is the parent toolbar action copied
                ' into evOprtnTag and the key fields loaded from the CALLED string.
                If Not Session(StrKey & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrKey & "PrntTlBarAXN"), False)
                    Call ProcRetKeyFldValFrmSes(Session(StrKey & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp call per TBLOMTASK row with a non-blank CTLID, lowercasing the
    ''' flag columns and joining the calls with CRLF. For example, CTLID "TXTA", ENABLE "True",
    ''' VISIBLE "FALSE" and other columns blank gives
    ''' FnTaskGroupsProp('TXTA','true','false','','',''). With no usable rows, the result stays
    ''' Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrJSscript As String
            Dim i As Integer = 0
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                Dim CtlId As String = ""
                CtlId = Trim(FnChkDBNull(dr("CTLID"), "String"))
                Dim Enable As String = LCase(Trim(FnChkDBNull(dr("ENABLE"), "String")))
                Dim Visible As String = LCase(Trim(FnChkDBNull(dr("VISIBLE"), "String")))
                Dim RdOnly As String = LCase(Trim(FnChkDBNull(dr("READONLY"), "String")))
                Dim RowHide As String = LCase(Trim(FnChkDBNull(dr("ROWHIDE"), "String")))
                Dim CtlClear As String = LCase(Trim(FnChkDBNull(dr("CLEARCTL"), "String")))
                Dim FocusCtl As String = Trim(FnChkDBNull(dr("FOCUSTOCTRL"), "String"))
                If Not CtlId = "" Then
                    StrJSscript = StrJSscript & "FnTaskGroupsProp('" & CtlId & "','" & Enable & "','" & Visible & "','" & RdOnly & "','" & RowHide & "','" & CtlClear & "')" & vbCrLf
                    ' A focus target counts only on rows with a CTLID. When several rows name one,
                    ' ViewState keeps the last.
                    If Not FocusCtl = "" Then
                        ViewState("FocusToCtrl") = FocusCtl
                        SetFocus(FocusCtl)
                    End If
                End If
                dr = Nothing
            Next
            Return StrJSscript
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim tmpStrScript As String = FnOMTaskGroupsProp(dsFlds)
            ' VB treats Nothing as equal to "", so a Nothing script from FnOMTaskGroupsProp also
            ' skips registration.
            If Not tmpStrScript = "" Then
                ' The script is saved to ViewState in both branches. The second argument tells
                ' ProcRegStartOMTask whether the "OMTask" key is already registered.
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = tmpStrScript
                    Call ProcRegStartOMTask(tmpStrScript, False)
                Else
                    ViewState("OMTaskGroup") = tmpStrScript
                    Call ProcRegStartOMTask(tmpStrScript, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table element whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in xmlDoc, changing the document in place. On success it returns ResValue;
    ''' otherwise it returns strCaptn unchanged. Because VB compares Nothing equal to "", an empty
    ''' ResValue is also ignored.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim NodeFound As Boolean = False
            If Not ResValue = Nothing Then
                Dim StrXMLPath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim itemNode As System.Xml.XmlNode = xmlDoc.SelectSingleNode(StrXMLPath)
                If Not IsNothing(itemNode) Then
                    Dim RowNode As XmlNodeList = itemNode.ParentNode.SelectNodes("PageCtlCaption")
                    If RowNode.Count > 0 Then
                        RowNode.Item(0).InnerText = ResValue
                        NodeFound = True
                    End If
                End If
            End If
            If NodeFound = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated "key|value" pairs and writes each into Session.
    ''' For example, "A|1,,B|2,|3" sets A to "1" and B to "2", skipping the empty entry and the
    ''' empty key. "C|4|5" stores only "4".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim strPair() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim Cnt As Integer = strPair.Length - 1
                For i As Integer = 0 To Cnt
                    If Not strPair(i) = "" Then
                        ' The declared size does not matter because the Split result replaces the
                        ' array.
                        Dim StrVal(2) As String
                        StrVal = FnSplit(strPair(i), "|")
                        If StrVal.Length > 1 AndAlso Not StrVal(0) = "" Then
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
    ''' VB Split returns a one-element array holding "" for empty input, which is why callers test
    ''' for empty elements.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only these three control IDs trigger a refill, each with its own list purpose code. Any
    ''' other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOTxnType"
                    FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    FnFillcombo(CBOTxnCyID, "CY")
                Case "CBOEMI"
                    FnFillcombo(CBOEMI, "EMICHANGE")
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Normal call: a "#"-separated record in HdnDynTlBrChange whose first part differs from
    ''' ToolTxt is moved into ViewState and the field is cleared. Error call: the stashed record is
    ''' restored only if its first part now equals ToolTxt. For example, a record "M#…" stashed
    ''' while ToolTxt is "A" is restored by an error call made when ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim strarrayrec() As String = Split(HdnDynTlBrChange.Value, "#")
                    If strarrayrec(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim strarrayrec() As String = Split(ViewState("DynTlBar"), "#")
                    If strarrayrec(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        'Purpose : It will generalized function for filling the combo
        'Arguments : Combobox Name, Purpose like country list, state list.
        Try
            Dim strseltext As String = "<Select>"
            Dim strselvalue As String = ""
            Dim countj As Integer
            Dim dsCombo As DataSet
            ' The timestamp is written before serialization, so the XML request carries the
            ' current date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            dsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            ' The current selection is saved before Items.Clear removes it, so it can be
            ' reselected after the list is rebuilt.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strseltext = ctrlName.SelectedItem.Text
                strselvalue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsCombo.Tables.Count > 0 Then
                With dsCombo.Tables(0)
                    If .Rows.Count > 0 Then

                        For countj = 0 To .Rows.Count - 1
                            ' With two or more columns, column 0 is the text and column 1 the
                            ' value. With a single column, it serves as both.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(countj).Item(0), .Rows(countj).Item(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(countj).Item(0), .Rows(countj).Item(0)))
                            End If

                        Next
                    End If
                End With
            End If

            ' strselvalue is never DBNull here, so FnChkDBNull only trims it and strips line
            ' breaks. If the old value is gone from the new list, nothing is explicitly selected
            ' and the dropdown shows its first item, "<Select>".
            Dim selItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strselvalue, "String"))
            If Not IsNothing(selItem) Then selItem.Selected = True
        Catch
            Throw
        End Try
    End Function

    Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            'fetch the value from the list box & pass the primary key to the BTN Action
            Dim StrValueArr As String() = Split(KeyWords, StrSeperator)
            Dim CountArr As Integer = StrValueArr.Length - 1
            ' The loop stops at the last index, so shorter input fills fewer controls and fields
            ' beyond index 5 are ignored.
            For i As Integer = 3 To CountArr
                Select Case i
                    Case 3
                        HDNIBTNo.Value = StrValueArr(3).ToString
                    Case 4
                        TXTFASTxnID.Text = StrValueArr(4).ToString
                    Case 5
                        LBLBusnDt.Text = StrValueArr(5).ToString
                End Select
            Next

            If StrValueArr.Length > 2 Then
                Dim StrKey As String = StrValueArr(2)
                Select Case StrKey
                    Case "C" 'Data Changed
                        ToolTxt.Value = "M"
                    ' Case Nothing also matches an empty field, since VB string comparison treats
                    ' Nothing as "".
                    Case Nothing
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = StrValueArr(2)
                End Select
                ' The toolbar action runs only when a primary key was left in Session. The key is
                ' then cleared either way, so a later request cannot reuse it.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ' With fewer than three fields there is no action, and the page goes to "Z".
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Dynamic Toolbar"

    ''' <summary>
    ''' Stores the first letter of the operation tag as the parent page action, preferring ViewState
    ''' OprtnTagTemp over evOprtnTag. A leading "G" is stored as "N", so "Gx" gives "N" while "Mx"
    ''' gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If Not ViewState("OprtnTagTemp") = Nothing Then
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
    ''' Reads back what FnAsgnSessionVar stored, except that screen type "V" forces "V". The value
    ''' is written into evOprtnTag before FnAssignToDataset copies the page state.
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
    ''' FnAssignToDataset must run before serialization, or page edits are not sent. Element 1 of
    ''' the reply is parsed back into ColnEntVar and dsFlds before FnExecuteTask runs, and element 0
    ''' becomes the result.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' The result is assigned through the function name. With no declared return type, the
            ' method returns Object.
            FnSaveValues = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows the same sequence as FnSaveValues but calls FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues exactly, so any different outcome depends on state such as
    ''' evOprtnTag set before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The same fetch sequence, with a body identical to FnRetValues.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The same fetch sequence again. Whatever marks the request as a draft fetch must already be
    ''' in the dataset or entity values.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The same sequence as FnSaveValues, sending the serialized page to FnDeleteFrmDB instead.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim arrInputString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            arrInputString = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arrInputString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrInputString(0)
            Call FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region


End Class
End Namespace
