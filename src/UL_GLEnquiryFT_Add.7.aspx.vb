' Code-behind for a web form that moves values between page controls, a shared field dataset
' (dsFlds), the collection ColnEntVar, ViewState and Session, and exchanges those values as XML
' through objOMan. Query-string, hidden-field and session values set the child-page flag, the
' toolbar action and the key fields on entry. A TBLOMTASK table is turned into client script calls
' that set control states. The save, fetch and delete methods share one sequence:
' FnAssignToDataset, stamp evDateTime, serialize, call objOMan, parse the returned XML back into
' the same dsFlds and ColnEntVar, then FnExecuteTask(False).
Imports System.Data
Imports WELNONOFRW.FRW.TTPostingEngine
Imports OM_FAS
Imports System.Web.UI
Imports TTSelector
Imports System.Web.UI.WebControls
Imports Xml = System.Xml

Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page


#Region "Declarations"

#End Region

    ''' <summary>
    ''' Ctrl is late bound, so any object without a Checked member fails at run time, and the Catch
    ''' only rethrows the exception unchanged. FnSetBlnValue does the reverse mapping.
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
    ''' Only the exact text "Y" checks the control; "y", "", Nothing and any other value uncheck it.
    ''' No value is ever assigned to the function, so it returns Nothing.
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
    ''' Both parameters are untyped Objects, and the type name is matched after trimming and
    ''' upper-casing, so " int32 " counts as Int32. A DBNull becomes "" for String and 0 for the
    ''' numeric names, and the result always comes back as text; for example, a DBNull Double
    ''' becomes "0".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select

            ' Every line break is removed without putting a space in its place, so "ab" & vbCrLf &
            ' "cd" becomes "abcd". Leading and trailing spaces are then trimmed from the whole
            ' value.
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")

            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The CHILD value must be exactly "YES" or "NO". Any other value leaves IsChildPage as it
    ''' already was, and that value is still saved to ViewState so later postbacks can read it.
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
    ''' The page key is the second part of HdnPageQryStrVal, and both session keys start with it.
    ''' Nothing changes unless both the PrntTlBarAXN entry and the CALLED entry exist; the CALLED
    ''' string is then parsed by ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrPageKey As String = ""
            StrPageKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If Not (Session(StrPageKey & "PrntTlBarAXN") Is Nothing) Then
                ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If Not (Session(StrPageKey & "CALLED") Is Nothing) Then
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(String & PrntTlBarAXN). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    FnChangeColValues("evOprtnTag", Session(StrPageKey & "PrntTlBarAXN"), False)
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(String & CALLED). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    ProcRetKeyFldValFrmSes(Session(StrPageKey & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each row of TBLOMTASK with a non-empty CTLID adds one script line. The flag columns are
    ''' lower-cased, so a row with CTLID "TXTBrID", ENABLE "N" and the other flags empty gives
    ''' FnTaskGroupsProp('TXTBrID','n','','','',''). The result starts as Nothing, so it stays
    ''' Nothing when no row qualifies.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim x As Integer
            For x = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(x)
                Dim StrCtlID As String = ""
                Dim StrEnable As String
                Dim StrReadOnly As String
                Dim StrVisible As String
                Dim StrRowhide As String
                Dim StrClearctl As String
                Dim StrFocusToCtrlID As String
                StrCtlID = Trim(FnChkDBNull(dr.Item("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(dr.Item("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(dr.Item("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(dr.Item("READONLY"), "String")))
                StrRowhide = LCase(Trim(FnChkDBNull(dr.Item("ROWHIDE"), "String")))
                StrClearctl = LCase(Trim(FnChkDBNull(dr.Item("CLEARCTL"), "String")))
                StrFocusToCtrlID = Trim(FnChkDBNull(dr.Item("FOCUSTOCTRL"), "String"))
                If StrCtlID <> "" Then
                    FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowhide & "','" & StrClearctl & "')" & vbNewLine
                    If StrFocusToCtrlID <> "" Then
                        ' Every row that has a focus target overwrites this ViewState entry, so
                        ' the target of the last such row is the one kept.
                        ViewState("FocusToCtrl") = StrFocusToCtrlID
                        SetFocus(StrFocusToCtrlID)
                    End If
                End If
                dr = Nothing
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When the script from FnOMTaskGroupsProp is Nothing, it compares equal to "" in VB, so
    ''' nothing is registered. Otherwise the script is kept in ViewState("OMTaskGroup"), and the
    ''' second argument tells ProcRegStartOMTask whether an "OMTask" startup script already exists.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroups As String
            StrOMTaskGroups = FnOMTaskGroupsProp(dsFlds)
            If StrOMTaskGroups <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrOMTaskGroups
                    ProcRegStartOMTask(StrOMTaskGroups, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroups
                    ProcRegStartOMTask(StrOMTaskGroups, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' xmlDoc is changed in place. The first PageCtlCaption next to the PageCtlName equal to
    ''' StrName is overwritten with ResValue, and ResValue is returned. If ResValue is empty or
    ''' Nothing, or no such node exists, strCaptn is returned and the document is left untouched.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnNodeFound As Boolean = False

            ' In VB, comparing a string with Nothing treats Nothing as "", so an empty ResValue is
            ' skipped here as well.
            If ResValue <> Nothing Then
                Dim strNdeValue As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim xnodChildNodes As Xml.XmlNodeList
                Dim xnodParNode As Xml.XmlNode
                xnodParNode = xmlDoc.SelectSingleNode(strNdeValue)
                If Not IsNothing(xnodParNode) Then
                    xnodChildNodes = xnodParNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xnodChildNodes.Count > 0 Then
                        xnodChildNodes.Item(0).InnerText = ResValue
                        blnNodeFound = True
                    End If
                End If
            End If

            ''UPGRADE_WARNING: Couldn't resolve default property of object FnAsgnCaptn. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            If blnNodeFound = True Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated key|value pairs; for example, "A|1,B|2" sets
    ''' Session("A") to "1" and Session("B") to "2". Empty entries, entries without "|" and entries
    ''' with an empty key are skipped. Any text after a second "|" is ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim strKeyPair() As String
            Dim strKeyValue() As String
            Dim x As Integer
            If FnRtnColValue("evOMSessionValue") <> "" Then
                strKeyValue = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For x = 0 To strKeyValue.Length - 1
                    If strKeyValue(x) <> "" Then
                        ReDim strKeyPair(2)
                        strKeyPair = FnSplit(strKeyValue(x), "|")
                        If strKeyPair.Length > 1 AndAlso strKeyPair(0) <> "" Then
                            ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            Session(strKeyPair(0)) = strKeyPair(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This wraps the VB Split function, which gives a one-element array holding "" for an empty
    ''' input. Callers therefore still see Length 1 in that case.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only CBOCboDate has a control-specific task, which refills it from the "GLRep" list. Any
    ''' other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOCboDate"
                    FnFillcombo(CBOCboDate, "GLRep")
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' HdnDynTlBrChange holds an action code followed by "#"-separated parts. In normal mode, a
    ''' value whose code differs from ToolTxt is moved into ViewState("DynTlBar") and the field is
    ''' cleared. With IsFrmErrMsg True, the stored value goes back into the field only when its code
    ''' equals ToolTxt, and ViewState is then emptied.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrDynBrTemp() As String
            Dim StrDynBr() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrDynBrTemp = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynBrTemp(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' An unset ViewState entry is Nothing, which compares equal to "", so Split is
                ' never reached when nothing was stored.
                If ViewState("DynTlBar") <> "" Then
                    StrDynBr = Split(ViewState("DynTlBar"), "#")
                    If StrDynBr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = CType(ViewState("DynTlBar"), String)
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The current dsFlds and ColnEntVar are serialized and sent with strPurpose to
    ''' objOMan.FnRtnListItem, so the list returned depends on the page state at call time. The list
    ''' is rebuilt with a "&lt;Select&gt;" placeholder whose value is "", followed by one item per
    ''' row of the first table.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim DS As DataSet
            Dim i, j As Integer
            Dim StrVal As String = "<Select>"
            Dim StrKey As String = ""
            ' evDateTime is stamped before serializing so that the list request carries the
            ' current date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            DS = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrVal = ctrlName.SelectedItem.Text
                StrKey = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If DS.Tables.Count > 0 Then
                With DS.Tables(0)
                    If .Rows.Count > 0 Then
                        For j = 0 To .Rows.Count - 1
                            ' With two or more columns, column 0 is the text and column 1 the
                            ' value; with a single column, column 0 serves as both.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(j).Item(0), .Rows(j).Item(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(j).Item(0), .Rows(j).Item(0)))
                            End If
                        Next
                    End If
                End With
            End If
            ' The key saved before the clear is selected again in the rebuilt list when it is
            ' one of the new values. When nothing was selected, it matches the placeholder item
            ' added first.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrKey, "String"))) Then
                ctrlName.Items.FindByValue(FnChkDBNull(StrKey, "String")).Selected = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' KeyWords is split on StrSeperator. Positions 3 to 9 fill the key fields in a fixed order,
    ''' parts past position 9 are ignored, and positions 0 and 1 are not read here. The value at
    ''' position 6 must already be an item of CBOCboDate, since its Selected flag is set on the item
    ''' that FindByValue returns.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrArr() As String
            StrArr = Split(KeyWords, StrSeperator)
            Dim x As Integer
            For x = 3 To StrArr.Length - 1
                Select Case x
                    Case 3
                        TXTBrID.Text = StrArr(3).ToString
                    Case 4
                        TXTGLHeadID.Text = StrArr(4).ToString
                    Case 5
                        TXTGLHeadTo.Text = StrArr(5).ToString
                    Case 6
                        CBOCboDate.Items.FindByValue(StrArr(6).ToString).Selected = True
                    Case 7
                        TTDBusnsDt.Text = StrArr(7).ToString
                    Case 8
                        TTDFromDate.Text = StrArr(8).ToString
                    Case 9
                        TTDToDate.Text = StrArr(9).ToString
                End Select
            Next
            ' Position 2 is the toolbar action. For example, "x|y|C|..." stores "C" in ToolTxt but
            ' runs FnToolbarActions with "M", and an empty code becomes "Z". With fewer than three
            ' parts, ToolTxt is set to "Z" and no toolbar action runs.
            If StrArr.Length > 2 Then
                Select Case StrArr(2)
                    Case "C"
                        ToolTxt.Value = StrArr(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrArr(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only the first character of the operation tag is stored, and "G" is mapped to "N". For
    ''' example, "M1" gives "M" and "G2" gives "N". ViewState("OprtnTagTemp") takes precedence over
    ''' evOprtnTag whenever it is set.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Session("ParentPgAction") = "N"
                Else
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Session("ParentPgAction") = "N"
                Else
                    ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This reads back the value that FnAsgnSessionVar stored, so that method must run first.
    ''' Without it, ToolTxt and evOprtnTag are set from a missing session entry.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ''UPGRADE_WARNING: Couldn't resolve default property of object Session(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' FnAssignToDataset runs before serialization and evDateTime is stamped afterwards, so the XML
    ''' sent to FnSetToDB carries both. Result(0) is returned. Result(1) is parsed back into
    ''' ColnEntVar and dsFlds, with messages in StrRtnErrMsg, so the returned array needs at least
    ''' two elements.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Result() As String
            Result = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = Result(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The steps are the same as in FnSaveValues, except that the request goes to FnFetchFrmDB and
    ''' the fetched XML replaces the contents of dsFlds and ColnEntVar.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Result() As String
            Result = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = Result(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The body is identical to FnRetValues, so the request differs only by what dsFlds and
    ''' ColnEntVar hold when this method is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Result() As String
            Result = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = Result(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This repeats the FnFetchFrmDB sequence of FnRetValues unchanged. The page state set before
    ''' the call is the only thing that makes the request different.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Result() As String
            Result = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = Result(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This is the same fetch sequence again, ending with FnExecuteTask(False) after the reply has
    ''' been parsed into the shared state.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim Result() As String
            Result = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(Result(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = Result(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The sequence is the same, but the request goes to FnDeleteFrmDB. The returned XML is still
    ''' parsed back into dsFlds and ColnEntVar before strResult(0) is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strResult() As String
            strResult = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strResult(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strResult(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
