' Code-behind for a page that edits a head code. It keeps the query string in a pipe-separated
' hidden field, fills drop-down lists from a list service, and turns a task table into client
' script calls that set control properties. It also moves the toolbar mode between ViewState,
' Session and the "evOprtnTag" column. Save, fetch and delete all follow one order: copy the form
' into dsFlds, stamp "evDateTime", send dsFlds and ColnEntVar as XML to objOMan, load the returned
' XML back into dsFlds, then run FnExecuteTask. Session keys for a screen are prefixed with the
' second field of HdnPageQryStrVal.
Option Explicit On
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

#Region " Data Dictionary "
#End Region

#Region " Form Setup Procedures "
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four fields MID|SCR|MPT|ACR. Each field comes from the query
    ''' string when it is present and non-empty; otherwise it is carried over from the same position
    ''' of the previous value through FnRetPageHdnVal. With MID=7 and SCR=GL in the query and no MPT
    ''' or ACR, the new value starts "7|GL|" and ends with the old third and fourth fields.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim strTemp As String
            ' The old value is saved first because the next line overwrites the hidden field,
            ' while the carried-over fields must still be read from it.
            strTemp = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then HdnPageQryStrVal.Value = Request.QueryString("MID") & "|" Else HdnPageQryStrVal.Value = FnRetPageHdnVal(strTemp, 1) & "|"
            If Request.QueryString("SCR") <> "" Then HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|" Else HdnPageQryStrVal.Value &= FnRetPageHdnVal(strTemp, 2) & "|"
            If Request.QueryString("MPT") <> "" Then HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|" Else HdnPageQryStrVal.Value &= FnRetPageHdnVal(strTemp, 3) & "|"
            ' ACR is the last field, so no pipe follows it.
            If Request.QueryString("ACR") <> "" Then HdnPageQryStrVal.Value &= Request.QueryString("ACR") Else HdnPageQryStrVal.Value &= FnRetPageHdnVal(strTemp, 4)
            ' HdnStrTag keeps its earlier value when the fourth field is empty.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late bound and must have a Checked property. A checked control gives "Y" and
    ''' anything else gives "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then Return "Y" Else Return "N"
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only an exact "Y" checks the control, so "y", "" or "N" all clear it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then Ctrl.Checked() = True Else Ctrl.Checked() = False
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' DBNull becomes "" for String and 0 for Int16, Int32, Int64 and Double. The type name is
    ''' trimmed and compared without regard to case. Line breaks are then removed and the value is
    ''' trimmed, so "  AB" &amp; vbCrLf &amp; "C " comes back as "ABC", and a null Int32 comes back
    ''' as "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64")
                    If IsDBNull(strValue) Then strValue = 0
                Case UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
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
    ''' CHILD=YES sets IsChildPage True, while CHILD=NO or no CHILD parameter sets it False. Any
    ''' other value leaves the field as it was. The result is copied to ViewState so later postbacks
    ''' can read it.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Not Request.QueryString("CHILD") Is Nothing Then
                If Request.QueryString("CHILD") = "YES" Then
                    IsChildPage = True
                ElseIf Request.QueryString("CHILD") = "NO" Then
                    IsChildPage = False
                End If
            Else
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both "PrntTlBarAXN" and "CALLED" must exist in Session under the current screen prefix. The
    ''' parent toolbar action then becomes the operation tag, and the CALLED string is parsed for
    ''' key fields and the toolbar mode.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim ScrVal As String
            ScrVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(ScrVal & "PrntTlBarAXN") Is Nothing Then
                If Not Session(ScrVal & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", CStr(Session(ScrVal & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(ScrVal & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Each TBLOMTASK row with a non-empty CTLID adds one script line, with the flag values
    ''' lowercased. A row with CTLID "TXTA", ENABLE "Y", VISIBLE "N" and the rest null produces
    ''' FnTaskGroupsProp('TXTA','y','n','','','') followed by a line break. Rows with an empty CTLID
    ''' are skipped entirely, including their FOCUSTOCTRL.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intCtrl As Integer
            Dim StrOMTaskGroup As String = ""
            For intCtrl = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intCtrl)
                    Dim strFocusToCtrl As String = ""
                    Dim StrControlName As String, strEnable As String, strVisible As String, strReadOnly As String, strRowHide As String, strClearCtrl As String
                    StrControlName = Trim(CStr(FnChkDBNull(.Item("CTLID"), "String")))
                    strEnable = LCase(Trim(CStr(FnChkDBNull(.Item("ENABLE"), "String"))))
                    strVisible = LCase(Trim(CStr(FnChkDBNull(.Item("VISIBLE"), "String"))))
                    strReadOnly = LCase(Trim(CStr(FnChkDBNull(.Item("READONLY"), "String"))))
                    strRowHide = LCase(Trim(CStr(FnChkDBNull(.Item("ROWHIDE"), "String"))))
                    strClearCtrl = LCase(Trim(CStr(FnChkDBNull(.Item("CLEARCTL"), "String"))))
                    strFocusToCtrl = Trim(CStr(FnChkDBNull(.Item("FOCUSTOCTRL"), "String")))
                    If StrControlName <> "" Then
                        StrOMTaskGroup &= "FnTaskGroupsProp('" & StrControlName & "','" & strEnable & "','" _
                        & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtrl & "')" & vbCrLf
                        ' When several rows name a focus control, the last one read is the one
                        ' kept.
                        If strFocusToCtrl <> "" Then ViewState("FocusToCtrl") = strFocusToCtrl

                    End If
                End With
            Next
            Return StrOMTaskGroup
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The script is stored in ViewState on either branch. The flag passed to ProcRegStartOMTask is
    ''' True only when an "OMTask" startup script is already registered. Nothing is stored or
    ''' registered when the task table yields no lines.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try

            Dim StrOMTaskGroup As String
            StrOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If StrOMTaskGroup <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, True)
                End If
                ' FocusToCtrl may hold a value left in ViewState by an earlier request, not only
                ' one set by this call.
                If ViewState("FocusToCtrl") <> Nothing Then
                    SetFocus(CStr(ViewState("FocusToCtrl")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Finds the Table element under DETAIL whose PageCtlName equals StrName and writes ResValue
    ''' into its first PageCtlCaption, changing xmlDoc in place. It returns ResValue only when that
    ''' write happened. An empty ResValue, a missing control or a missing caption node returns
    ''' strCaptn unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        'Updating Xml for captions Language specific
        Dim blnValueSet As Boolean
        Dim xmlNodeLst As System.Xml.XmlNodeList
        Dim xmlNode As System.Xml.XmlNode
        Try
            blnValueSet = False

            If ResValue <> vbNullString Then
                xmlNode = xmlDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName")
                If Not IsNothing(xmlNode) Then
                    xmlNodeLst = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeLst.Count > 0 Then
                        xmlNodeLst.Item(0).InnerText = ResValue 'sets Captions
                        blnValueSet = True
                    End If
                End If
            End If

            If blnValueSet = True Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' "evOMSessionValue" holds comma-separated key|value pairs, so "A|1,B|2" sets Session("A") to
    ''' "1" and Session("B") to "2". Empty items, items without a pipe and items with an empty key
    ''' are skipped. Parts after the second pipe are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim arrStrSesValue() As String, arrTempStr() As String
                Dim intForCount, intCtr As Integer
                arrStrSesValue = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intForCount = arrStrSesValue.Length - 1
                For intCtr = 0 To intForCount
                    If arrStrSesValue(intCtr) <> "" Then
                        ReDim arrTempStr(2)
                        arrTempStr = FnSplit(arrStrSesValue(intCtr), "|")
                        If arrTempStr.Length > 1 AndAlso arrTempStr(0) <> "" Then Session(arrTempStr(0)) = arrTempStr(1)
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wraps Visual Basic Split. An empty Value gives a one-element array holding "", which the
    ''' caller above skips.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Maps a combo's control ID to the list purpose code sent to the list service. Other IDs do
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOHeadType"
                    FnFillcombo(CBOHeadType, "TXNTYP")
                Case "CBOHeadCatg"
                    FnFillcombo(CBOHeadCatg, "HDCTG")
                Case "CBOCyId"
                    FnFillcombo(CBOCyId, "CY")
            End Select
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' HdnDynTlBrChange holds a "#"-separated value whose first part is a toolbar mode. Normally,
    ''' if that mode differs from ToolTxt, the value moves into ViewState and the hidden field is
    ''' cleared. On the error path it is restored once ToolTxt matches again. For example, hidden
    ''' "M#x" with ToolTxt "A" goes to ViewState, and a later error with ToolTxt "M" puts "M#x"
    ''' back.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim StrDynTlBrChange() As String
                    StrDynTlBrChange = Split(HdnDynTlBrChange.Value, "#")
                    If StrDynTlBrChange(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim strDynTlbar() As String
                    strDynTlbar = Split(ViewState("DynTlBar"), "#")
                    If strDynTlbar(0) = ToolTxt.Value Then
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
    ''' Keeps the selected value, then rebuilds the list with a "&lt;Select&gt;" entry of value ""
    ''' first. Rows come from the first table the list service returns. With two or more columns,
    ''' column 0 is the text and column 1 the value; with one column it is used for both. The
    ''' earlier value is reselected if it is still in the new list, otherwise "&lt;Select&gt;" stays
    ''' selected.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim tblLoc As DataTable
            Dim intCount As Integer, intForCount As Integer
            Dim strhidden As String = "<Select>", StrHdnVal As String = ""
            ' The timestamp is written into the dataset before the next line serializes dsFlds
            ' into the list request.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsLoc As DataSet = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            If Not IsNothing(ctrlName.SelectedItem) Then
                strhidden = ctrlName.SelectedItem.Text
                StrHdnVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If dsLoc.Tables.Count > 0 Then
                tblLoc = dsLoc.Tables(0)
                If tblLoc.Rows.Count > 0 Then
                    intForCount = tblLoc.Rows.Count - 1
                    For intCount = 0 To intForCount
                        If tblLoc.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(tblLoc.Rows(intCount).Item(0), tblLoc.Rows(intCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(tblLoc.Rows(intCount).Item(0), tblLoc.Rows(intCount).Item(0)))
                        End If
                    Next
                End If
                tblLoc = Nothing
            End If
            Dim liSel As ListItem = ctrlName.Items.FindByValue(CStr(FnChkDBNull(StrHdnVal, "String")))
            If Not IsNothing(liSel) Then liSel.Selected = True
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Process Keys on Search/Link Help "

    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim intCount, intForCount As Integer
        Dim strArray() As String
        Try
            strArray = Split(KeyWords, StrSeperator)
            intForCount = strArray.Length - 1
            ' Counting starts at position 3, and position 3 does nothing. A key with fewer than
            ' five parts therefore leaves TXTGLHeadId unchanged.
            For intCount = 3 To intForCount
                Select Case intCount
                    Case 3

                    Case 4
                        TXTGLHeadId.Text = (strArray(4)).ToString
                End Select
            Next
            ' Field 2 holds the toolbar mode and field 4 the head id. With parts "a", "b", "M",
            ' "x", "GL01" the id becomes "GL01" and the mode "M". Mode "C" is kept in ToolTxt but
            ' runs the "M" toolbar actions. An empty mode runs as "Z". A key with fewer than three
            ' parts sets "Z" without running any toolbar actions.
            If strArray.Length > 2 Then
                Select Case strArray(2)
                    Case "C"
                        ToolTxt.Value = strArray(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = strArray(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Process Related to Toolbar * Session Management for this page"

    ''' <summary>
    ''' Takes the first character of ViewState "OprtnTagTemp" when it is set, otherwise of the
    ''' "evOprtnTag" column. "G" is stored in Session("ParentPgAction") as "N", so "GX" gives "N"
    ''' and "MX" gives "M".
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
    ''' Reverses FnAsgnSessionVar. Screen type "V" forces mode "V"; otherwise the mode saved in
    ''' Session is used. The mode is then written to "evOprtnTag" and the form is copied into the
    ''' dataset.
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

#End Region

#Region " Database Manipulation "

    ''' <summary>
    ''' The form is copied into dsFlds before serializing, so the request carries the current
    ''' control values. objOMan returns two parts: part 0 is returned to the caller, and part 1 is
    ''' XML loaded back into dsFlds before FnExecuteTask runs on the refreshed data. The function
    ''' has no declared return type, so the result is an Object.
    ''' </summary>
    Public Function FnSaveValues()
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the same request as the three fetch functions below. Any difference between these
    ''' fetches can only come from the operation tag and other state set in dsFlds or ColnEntVar
    ''' before the call.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses the same order as the save, but sends the request to FnDeleteFrmDB. The returned XML
    ''' still replaces the contents of dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Dim arrStrSplit() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrStrSplit = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrStrSplit(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = arrStrSplit(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
