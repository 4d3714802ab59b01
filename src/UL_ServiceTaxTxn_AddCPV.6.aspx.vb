' Code-behind for a transaction page that keeps its menu and screen context in a pipe-delimited
' hidden field and restores the record action and key fields from Session. It also rebuilds
' dropdown lists and turns TBLOMTASK rows into client script calls that set control state. The
' save, fetch and delete functions all follow the same order: copy the controls into dsFlds, stamp
' evDateTime, serialise ColnEntVar and dsFlds with objXmlMsg, and call objOMan. The reply is then
' parsed back into the same objects before FnExecuteTask(False) runs. ViewState, Session, dsFlds
' and ColnEntVar are the state these methods share.
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports WELNONO
Imports WELNONOFRW
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

#Region "TEMPLATE CODE"

#Region "COMMON CONTROL INITIALISATION PROCEDURE : DO NOT TOUCH THIS PROC"
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR" with no pipe after the last part. Each part
    ''' comes from the query string when present and non-empty; otherwise FnRetPageHdnVal reads that
    ''' part from the field's earlier value.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The earlier value is kept here because the hidden field is overwritten from the
            ' first branch onward, and every fallback must read the old value.
            Dim StrTmp As String = Me.HdnPageQryStrVal.Value
            ' A missing key returns Nothing, and Nothing compares equal to "" in VB, so an absent
            ' key and an empty key both take the fallback.
            If Request.QueryString("MID") <> "" Then
                Me.HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                Me.HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTmp, eHdnQryStr.MenuId) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTmp, eHdnQryStr.ScreenID) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTmp, eHdnQryStr.MenuPath) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTmp, eHdnQryStr.AccessRights)
            End If
            ' HdnStrTag changes only when the access-rights part is non-empty; an empty part
            ' leaves its previous value in place.
            If FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.AccessRights) <> "" Then
                Me.HdnStrTag.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.AccessRights)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads Checked late-bound, so any control with a Checked property works. True gives "Y" and
    ''' anything else gives "N". A control without Checked fails at run time and the error is
    ''' rethrown.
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
    ''' Only the exact value "Y" checks the control; every other value, including an empty one,
    ''' clears it.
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
    ''' A DBNull becomes "" for String or 0 for the numeric type names; other type names get no
    ''' substitution. The value is then stripped of line breaks and trimmed, so a numeric 0 comes
    ''' back as "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then strValue = 0
            End Select
            ' The CRLF pair is removed first, then any lone CR or LF. Both "a" CRLF "b" and "a" LF
            ' "b" end up as "ab".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A missing CHILD parameter means not a child page. Values other than "YES" or "NO" leave
    ''' IsChildPage as it was, and that value is still copied into ViewState.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                Me.IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                Me.IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                Me.IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetItAction()
        Try
            ' The Session keys are prefixed with the screen id, so each screen's toolbar action
            ' and called-record keys are kept apart.
            Dim StrScrId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            ' Both Session entries must exist before the stored action is copied into evOprtnTag
            ' and the key fields are restored.
            If Session(StrScrId & "PrntTlBarAXN") IsNot Nothing Then
                If Session(StrScrId & "CALLED") IsNot Nothing Then 'C We will enter here first time only
                    '===========================================
                    'V THIS CODE PULLS THE LATEST RECORD ACTION 
                    'V AND RECORD UNIQUE PRIMARY FIELDS VALUES 
                    'V FROM THE SESSIONS.
                    '===========================================
                    FnChangeColValues("evOprtnTag", Session(StrScrId & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrScrId & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) script line for each TBLOMTASK row that has a non-empty
    ''' CTLID, passing ENABLE, VISIBLE, READONLY, ROWHIDE and CLEARCTL in lower case. For example,
    ''' CTLID TXTA with ENABLE "Y", VISIBLE "N" and the rest empty gives
    ''' FnTaskGroupsProp('TXTA','y','n','','',''). If no row qualifies, the result is Nothing, which
    ''' callers comparing with "" treat as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As Data.DataSet) As String
        Try
            Dim TaskGroupProp As String
            Dim i As Int32
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                Dim CLEARCTL As String = ""
                Dim CTLID As String = Trim(CStr(FnChkDBNull(dr.Item("CTLID"), "String")))
                Dim ENABLE As String = LCase(Trim(CStr(FnChkDBNull(dr.Item("ENABLE"), "String"))))
                Dim VISIBLE As String = LCase(Trim(CStr(FnChkDBNull(dr.Item("VISIBLE"), "String"))))
                Dim [READONLY] As String = LCase(Trim(CStr(FnChkDBNull(dr.Item("READONLY"), "String"))))
                Dim ROWHIDE As String = LCase(Trim(CStr(FnChkDBNull(dr.Item("ROWHIDE"), "String"))))
                CLEARCTL = LCase(Trim(CStr(FnChkDBNull(dr.Item("CLEARCTL"), "String"))))
                Dim FOCUSTOCTRL As String = Trim(CStr(FnChkDBNull(dr.Item("FOCUSTOCTRL"), "String")))
                If CTLID <> "" Then
                    TaskGroupProp = TaskGroupProp & "FnTaskGroupsProp('" & CTLID & "','" & ENABLE & "','" & VISIBLE & "','" & [READONLY] & "','" & ROWHIDE & "','" & CLEARCTL & "')" & vbCrLf
                    ' FOCUSTOCTRL is not part of the script. Each row that names one calls
                    ' SetFocus and overwrites ViewState, so ViewState keeps the last such row's
                    ' control.
                    If FOCUSTOCTRL <> "" Then
                        ViewState("FocusToCtrl") = FOCUSTOCTRL
                        SetFocus(FOCUSTOCTRL)
                    End If
                End If
                dr = Nothing
            Next
            Return TaskGroupProp
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Both branches store the script in ViewState. The second argument to ProcRegStartOMTask is
    ''' True only when a startup script with the key "OMTask" is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As Data.DataSet)
        Try
            Dim StrOMTskGrpProp As String = FnOMTaskGroupsProp(dsFlds)
            If StrOMTskGrpProp <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrOMTskGrpProp
                    ProcRegStartOMTask(StrOMTskGrpProp, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTskGrpProp
                    ProcRegStartOMTask(StrOMTskGrpProp, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Finds the Table node whose PageCtlName equals StrName, overwrites its first PageCtlCaption
    ''' with ResValue, and returns ResValue. When there is no match or no caption node, strCaptn
    ''' comes back unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnCaptnLoaded As Boolean = False
            ' An empty ResValue also compares equal to Nothing here, so "" never replaces a
            ' caption.
            If ResValue <> Nothing Then
                Dim StrPath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim VNode As System.Xml.XmlNode = xmlDoc.SelectSingleNode(StrPath)
                If Not IsNothing(VNode) Then
                    Dim xmlvLst As System.Xml.XmlNodeList = VNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlvLst.Count > 0 Then
                        xmlvLst.Item(0).InnerText = ResValue
                        blnCaptnLoaded = True
                    End If
                End If
            End If
            If blnCaptnLoaded Then Return ResValue Else Return strCaptn
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. For example, "A|1,B|2" sets
    ''' Session("A") to "1" and Session("B") to "2". Entries with no "|" or with an empty name are
    ''' skipped, and any parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim SesArrNames() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim intSnt As Integer
                For intSnt = 0 To SesArrNames.Length - 1
                    If SesArrNames(intSnt) <> "" Then
                        Dim SesVarName(2) As String
                        ' The split result replaces the three-slot array declared above, so that
                        ' declared size does not limit the parts.
                        SesVarName = FnSplit(SesArrNames(intSnt), "|")
                        If SesVarName.Length > 1 AndAlso SesVarName(0) <> "" Then
                            Session(SesVarName(0)) = SesVarName(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only CBOTxnType and CBOTxnCyID are refilled, using the list purposes TXNTYP and CY. Any
    ''' other control id does nothing.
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
    '--------------------------------------------------------
    'Gets the Status of Record Modification. 
    'Chid/Parnt Symbol (#) is used to detect that the record status is altered or not.
    'It also defines which page makes the changes in record status.
    'Format: Tlbar status # ScrCrTlBarAXN #  
    '--------------------------------------------------------
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        ' On the normal path, the marker moves into ViewState and the hidden field is cleared when
        ' its first segment differs from ToolTxt. On the error-message path, the marker is put
        ' back only when the stored first segment matches ToolTxt, and then ViewState is emptied.
        Try
            If IsFrmErrMsg = False Then
                'Following is used for Child/Parnt Symbol 
                If HdnDynTlBrChange.Value <> "" Then
                    ' Split on "#" puts the toolbar status first, so "M#N#" gives "M" as the part
                    ' compared with ToolTxt.
                    Dim StrVal() As String = Split(HdnDynTlBrChange.Value, "#")
                    If StrVal(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        'C If ToolTxt is not sent then delete the HdnDynTlBrChange value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
                'Parent Symbol Ends
            Else
                'Used for Unauthorised ErrMsg1
                If ViewState("DynTlBar") <> "" Then
                    Dim StrVal() As String = Split(ViewState("DynTlBar"), "#")
                    If StrVal(0) = ToolTxt.Value Then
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
    ''' Saves the current selection, fetches the list for strPurpose through objOMan, and rebuilds
    ''' the items with "&lt;Select&gt;" first. A table with two or more columns gives text from
    ''' column 0 and value from column 1; a single column supplies both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim strText As String = "<Select>"
            Dim strValue As String = ""
            Dim objDs As DataSet
            Dim dr As DataRow, dt As DataTable
            Dim i As Integer, intrno As Integer
            ' evDateTime is refreshed before the entity is serialised, so the list request carries
            ' the current time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objDs = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")

            If Not IsNothing(ctrlName.SelectedItem) Then
                strText = ctrlName.SelectedItem.Text
                strValue = ctrlName.SelectedItem.Value
            End If

            ' Clearing the items drops SelectedItem, which is why the selection is read first.
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If objDs.Tables.Count > 0 Then
                dt = objDs.Tables(0)
                If dt.Rows.Count > 0 Then
                    intrno = dt.Rows.Count - 1
                    For i = 0 To intrno
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dt.Rows(i).Item(0), dt.Rows(i).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dt.Rows(i).Item(0), dt.Rows(i).Item(0)))
                        End If
                    Next
                End If
                dt = Nothing
            End If
            ' An earlier selected value that is not in the refreshed list leaves nothing selected. With no
            ' earlier selection the value is "", which matches the "<Select>" item added above.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
#End Region

    '-------------------------------------------------------------------------
    ' PROCEDURE NAME    : ProcRetKeyFldValFrmSes
    ' DESCRIPTION       : Get the last Status of Operation and the last Primary Key Fields Unique Values from the Sessions
    ' INPUT PARAMETERS  : 
    ' OUTPUT PARAMETERS :
    '-------------------------------------------------------------------------
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' Splits the keys on StrSeperator. Elements 3, 4 and 5 fill HDNIBTNo, TXTFASTxnID and
        ' LBLBusnDt; shorter arrays skip these, and later elements are ignored. Element 2 holds
        ' the action: "C" becomes "M", "" becomes "Z", and other values pass through. With three
        ' or fewer elements... fewer than three elements, ToolTxt becomes "Z".
        Try
            Dim SessArr() As String = Split(KeyWords, StrSeperator)
            Dim intStr As Integer = 0, intI As Integer
            For intStr = 3 To SessArr.Length - 1
                Select Case intStr
                    Case 3
                        Me.HDNIBTNo.Value = SessArr(3).ToString
                    Case 4
                        Me.TXTFASTxnID.Text = SessArr(4).ToString
                    Case 5
                        Me.LBLBusnDt.Text = SessArr(5).ToString
                End Select
            Next
            If SessArr.Length > 2 Then
                Select Case SessArr(2)
                    Case "C"
                        Me.ToolTxt.Value = "M"
                    Case ""
                        Me.ToolTxt.Value = "Z"
                    Case Else
                        Me.ToolTxt.Value = SessArr(2)
                End Select
                ' A pending PRIMARYKEY copies the key and acronym, shows BtnParent, and replays
                ' the toolbar action. It is cleared right after, so this happens once per stored
                ' key.
                If Session("PRIMARYKEY") IsNot Nothing Then
                    Me.HDN_HDU_PK_ID.Value = CType(Session("PRIMARYKEY"), String)
                    Me.BtnParent.Visible = True
                    Me.HDNQryVUAcronym.Value = CType(Session("ACRONYM"), String)
                    FnToolbarActions(Me.ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                Me.ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    '-------------------------------------------------------------------------
    ' PROCEDURE NAME    : FnAsgnSessionVar
    ' DESCRIPTION       : Set the Session Variable Value
    ' INPUT PARAMETERS  : 
    ' OUTPUT PARAMETERS :
    '-------------------------------------------------------------------------
    Public Function FnAsgnSessionVar()
        ' Takes the first character of OprtnTagTemp from ViewState, or of evOprtnTag when that is
        ' empty, and maps "G" to "N". For example, "GX" stores "N" and "M1" stores "M".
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
    '-------------------------------------------------------------------------
    ' PROCEDURE NAME    : FnRetSessionVar
    ' DESCRIPTION       : Set the Session Variable Value to the configured TempToolTxt
    ' INPUT PARAMETERS  : 
    ' OUTPUT PARAMETERS :
    '-------------------------------------------------------------------------
    Public Function FnRetSessionVar()
        ' Reverses FnAsgnSessionVar: a "V" screen type forces "V", otherwise the stored
        ' ParentPgAction is used. The result goes into evOprtnTag and the dataset.
        Try
            If Me.StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = CType(Session("ParentPgAction"), String)
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
#Region "Common Save/ Acvtion Functions"
    ''' <summary>
    ''' FnAssignToDataset must run first so dsFlds matches the controls. objOMan returns a string
    ''' array: element 1 is XML parsed back into ColnEntVar and dsFlds, and element 0 is returned.
    ''' The result has no declared type, so it comes back as Object.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' A reply with fewer than two elements makes dsRes(1) fail, and the error is rethrown
            ' before any task runs.
            Dim dsRes() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as FnSaveValues, but using FnFetchFrmDB, and returns element 0 as a String.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsRes() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The shown code passes the same arguments as FnRetValues, so any difference in the records
    ''' returned comes from values already in ColnEntVar or dsFlds.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsRes() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Identical fetch call and order; only the method name differs from the other fetch functions.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsRes() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Identical fetch call and order again. The parsed reply overwrites dsFlds before
    ''' FnExecuteTask runs.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsRes() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same order as the others but calls FnDeleteFrmDB. Element 0 of the reply is returned, and
    ''' the parsed element 1 replaces the page's entity and dataset.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim dsRes() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), Me.blnAllowOverride)
            objXmlMsg.FuncGetXMLString(dsRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = dsRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region
#End Region

End Class
End Namespace
