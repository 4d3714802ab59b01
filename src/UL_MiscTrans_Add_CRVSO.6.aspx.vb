' Code-behind for a web page that keeps its screen context in a pipe-separated hidden field, maps
' checkboxes and database values to plain strings, and turns TBLOMTASK rows into client-side
' script calls. It also fills dropdowns from lists returned by objOMan and restores key fields and
' the toolbar mode from session strings. The data-messaging methods share one sequence:
' FnAssignToDataset, stamp evDateTime, serialize ColnEntVar and dsFlds through objXmlMsg, send the
' XML to objOMan, parse the reply back into the same objects, then run FnExecuteTask(False). The
' toolbar mode in ToolTxt and the operation tag evOprtnTag travel between these steps and the
' session.
Imports System.Xml
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page

#Region "Page Events"
    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated parts in the order MID, SCR, MPT, ACR. Each
    ''' part comes from the query string when it is present; otherwise it comes from the same
    ''' position (1 to 4) of the value posted back, so the context survives postbacks whose URL
    ''' lacks those keys.
    ''' </summary>
    Private Function FnInitScrSessions()

        Try
            ' The old hidden value is copied before the field is overwritten, because every
            ' fallback below reads from this copy.
            Dim StrTempQryStr As String
            StrTempQryStr = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTempQryStr, 1) + "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTempQryStr, 2) + "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTempQryStr, 3) + "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                ' ACR is the last part, so no pipe follows it.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTempQryStr, 4)
            End If

            ' HdnStrTag changes only when the fourth part is non-empty, so a blank ACR keeps the
            ' previous tag.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses a late-bound Checked property, so any control exposing it works; a control without it
    ''' raises an error that is rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If (Ctrl.Checked = True) Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only an exact "Y" checks the control; "y", "" or any other value unchecks it.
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
    ''' A DBNull becomes "" when StrType is String and 0 for the listed numeric types; the type name
    ''' is trimmed and compared case-insensitively. CR and LF are then stripped and the result is
    ''' trimmed, so a null Int32 comes back as "0" and "  AB" &amp; vbCrLf &amp; "C " becomes "ABC".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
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
            ' The CRLF pair is removed first, then any lone CR or LF left over.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            FnChkDBNull = Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' CHILD absent gives False, "YES" gives True and "NO" gives False. Any other value leaves
    ''' IsChildPage unchanged before it is stored in ViewState.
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
            Me.ViewState("IsChildPage") = IsChildPage

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The session keys are prefixed with the SCR part (position 2). Only when both the toolbar
    ''' action and the CALLED string exist is the action copied into evOprtnTag and the key fields
    ''' restored.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrScrTag As String
            StrScrTag = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrScrTag & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScrTag & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrScrTag & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrScrTag & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Emits one FnTaskGroupsProp('id','enable','visible','readonly','rowhide','clearctl') line per
    ''' row with a non-empty CTLID, with the flags lowercased. For example, CTLID TXTA with ENABLE
    ''' "Y" and VISIBLE "N" gives FnTaskGroupsProp('TXTA','y','n','','','').
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim i As Integer
        Dim strTaskGroups As String
        Try
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim drOMTask As DataRow
                Dim strCtlID, strClearCtl, strFocus As String
                Dim strEnable, strVisible, strReadOnly, strRowHide As String
                drOMTask = dsFlds.Tables("TBLOMTASK").Rows(i)
                strCtlID = ""
                strCtlID = Trim(FnChkDBNull(drOMTask("CTLID"), "String"))
                strEnable = LCase(Trim(FnChkDBNull(drOMTask("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(drOMTask("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(drOMTask("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(drOMTask("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(drOMTask("CLEARCTL"), "String")))
                strFocus = Trim(FnChkDBNull(drOMTask("FOCUSTOCTRL"), "String"))
                ' A row with a blank CTLID is skipped entirely, including its focus target.
                If Not strCtlID = "" Then
                    strTaskGroups += "FnTaskGroupsProp('" & strCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    ' Each later row with FOCUSTOCTRL overwrites the saved focus, so the last such
                    ' row wins.
                    If Not strFocus = "" Then
                        Me.ViewState("FocusToCtrl") = strFocus
                        SetFocus(strFocus)
                    End If
                End If
                drOMTask = Nothing
            Next
            ' When no row qualifies, the result is Nothing, which VB's = treats as equal to "" in
            ' FnGetOMTaskGroup.
            Return strTaskGroups
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The script is always saved under ViewState "OMTaskGroup". The second argument to
    ''' ProcRegStartOMTask is True only when a startup script keyed "OMTask" is already registered
    ''' for this request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strTaskGroups As String
            strTaskGroups = FnOMTaskGroupsProp(dsFlds)
            If Not strTaskGroups = "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    Me.ViewState("OMTaskGroup") = strTaskGroups
                    ProcRegStartOMTask(strTaskGroups, False)
                Else
                    Me.ViewState("OMTaskGroup") = strTaskGroups
                    ProcRegStartOMTask(strTaskGroups, True)
                End If

            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table whose PageCtlName equals StrName, writes ResValue into its first
    ''' PageCtlCaption in place in xmlDoc, and returns ResValue. If no such node exists, it returns
    ''' strCaptn and leaves the document unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String _
                                   , ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnNode As Boolean
        Dim nodLstCaptn As XmlNodeList
        Dim nodCtl As XmlNode
        Try
            blnNode = False
            ' In VB, "" = Nothing is True, so an empty ResValue also skips the update.
            If Not ResValue = Nothing Then
                Dim strCtlName As String
                strCtlName = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                nodCtl = xmlDoc.SelectSingleNode(strCtlName)
                If Not IsNothing(nodCtl) Then
                    nodLstCaptn = nodCtl.ParentNode.SelectNodes("PageCtlCaption")
                    If nodLstCaptn.Count > 0 Then
                        nodLstCaptn.Item(0).InnerText = ResValue
                        blnNode = True
                    End If
                End If
            End If

            If blnNode Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. For example, "A|1,B|2" sets
    ''' Session("A") = "1" and Session("B") = "2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Dim strCntr As Integer
        Dim strEachSes() As String
        Dim strMulSessions() As String
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                strMulSessions = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For strCntr = 0 To strMulSessions.Length - 1
                    If Not strMulSessions(strCntr) = "" Then
                        ReDim strEachSes(2)
                        strEachSes = FnSplit(strMulSessions(strCntr), "|")
                        ' An entry without a pipe or with an empty name is skipped, and parts
                        ' after the second are ignored.
                        If strEachSes.Length > 1 AndAlso Not strEachSes(0) = "" Then
                            Session(strEachSes(0)) = strEachSes(1)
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
    ''' Refills the dropdown that matches CtlID with its list purpose; any other ID does nothing.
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
    ''' HdnDynTlBrChange holds a "#"-separated string whose first part is a toolbar mode compared
    ''' with ToolTxt. Normally, a pending change for a different mode is moved into ViewState
    ''' "DynTlBar" and the field is cleared. After an error message, the stored value is put back
    ''' only if its mode equals the current one; for example, "M#..." stored while in mode V returns
    ''' once ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Dim StrBarChange() As String
        Dim StrPrevBarChangeTmp() As String
        Try
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrBarChange = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrBarChange(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrPrevBarChangeTmp = Split(ViewState("DynTlBar"), "#")
                    If StrPrevBarChangeTmp(0) = ToolTxt.Value Then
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
    ''' Rebuilds the dropdown from the list objOMan returns for strPurpose. The current selection is
    ''' remembered first and re-applied afterwards.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Dim objDset As DataSet
        Dim strSetSel As String
        Dim strSetSelVal As String
        Dim ds_Count, intRowCount As Integer

        Try
            strSetSel = "<Select>"
            strSetSelVal = ""
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day. It is written before serializing so the request carries it.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            objDset = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSetSel = ctrlName.SelectedItem.Text
                strSetSelVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' The placeholder with an empty value is always first, so it shows when nothing else
            ' is selected.
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If objDset.Tables.Count > 0 Then
                Dim datTab As DataTable
                datTab = objDset.Tables(0)
                If datTab.Rows.Count > 0 Then
                    ds_Count = datTab.Rows.Count - 1
                    For intRowCount = 0 To ds_Count
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column supplies both.
                        If datTab.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(datTab.Rows(intRowCount).Item(0), datTab.Rows(intRowCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(datTab.Rows(intRowCount).Item(0), datTab.Rows(intRowCount).Item(0)))
                        End If
                    Next
                End If
                datTab = Nothing
            End If
            ' The earlier value is reselected only if it still exists in the new list; otherwise
            ' no item is explicitly selected.
            Dim liSetSel As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strSetSelVal, "String"))
            If Not IsNothing(liSetSel) Then
                liSetSel.Selected = True
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Session Handling"
    ''' <summary>
    ''' The parts at indexes 3, 4 and 5 of KeyWords, split on StrSeperator, fill HDNIBTNo,
    ''' TXTFASTxnID and LBLBusnDt; later parts are ignored. For example, parts a,b,C,10,20,D set 10,
    ''' 20 and D and mode "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim i, intCnt As Integer
        Dim strValuePair() As String
        Try
            strValuePair = Split(KeyWords, StrSeperator)
            For i = 3 To strValuePair.Length - 1
                Select Case i
                    Case 3
                        HDNIBTNo.Value = strValuePair(3).ToString
                    Case 4
                        TXTFASTxnID.Text = strValuePair(4).ToString
                    Case 5
                        LBLBusnDt.Text = strValuePair(5).ToString
                End Select
            Next
            If strValuePair.Length > 2 Then
                ' Part 2 is the action: "C" maps to "M", empty maps to "Z", and anything else is
                ' used as it is.
                Select Case strValuePair(2)
                    Case "C"
                        ToolTxt.value = "M"
                    Case ""
                        ToolTxt.value = "Z"
                    Case Else
                        ToolTxt.value = strValuePair(2)
                End Select
                ' PRIMARYKEY is consumed once: it is copied and the toolbar is re-run, then it is
                ' cleared on every call with three or more parts.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ' Fewer than three parts means no action was passed, so the mode falls back to "Z".
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves the first letter of the operation tag as ParentPgAction, taken from ViewState
    ''' "OprtnTagTemp" when set or else from evOprtnTag. "G" maps to "N", so "GX" stores "N" and
    ''' "MQ" stores "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            ' An empty string equals Nothing here, so "" falls through to evOprtnTag.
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
    ''' Restores the mode saved by FnAsgnSessionVar unless the screen type is "V", which forces "V".
    ''' The mode is then pushed into evOprtnTag and the dataset.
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

#Region "Data Messaging"
    ''' <summary>
    ''' Order matters: screen values go into the dataset and the timestamp is set before
    ''' serializing. Element 1 of objOMan's reply is parsed back into ColnEntVar and dsFlds, and
    ''' element 0 is returned as the message.
    ''' </summary>
    Public Function FnSaveValues()

        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                   & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but the request goes to FnFetchFrmDB. What is fetched depends
    ''' only on the values already in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                   & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Body is identical to FnRetValues; only the caller's prior settings in ColnEntVar and dsFlds
    ''' distinguish the request.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                    & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Body is identical to FnRetValues, with the request distinguished only by the state already
    ''' set in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                   & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Body is identical to FnRetValues, so the request is shaped entirely by the values already in
    ''' ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                   & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, sent through FnDeleteFrmDB. The reply still overwrites
    ''' ColnEntVar and dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String

        Dim StrMsg(1) As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " _
                                                      & Now.TimeOfDay.ToString, False)
            StrMsg = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrMsg(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
