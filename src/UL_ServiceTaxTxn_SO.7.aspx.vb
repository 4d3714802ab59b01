' Code-behind helpers for a service tax transaction page, partly defined here, that move data
' between the web controls, the page's field collection (dsFlds, ColnEntVar), Session and
' ViewState. Screen identity comes from a "MID|SCR|MPT|ACR" hidden string rebuilt on each request,
' and keys and actions passed from a calling page are read back from Session. Every save, fetch
' and delete method runs the same sequence: copy control values into the dataset, stamp
' evDateTime, serialize to XML, call objOMan, parse the reply back into the same collections, then
' run FnExecuteTask(False). Task-group rows from the dataset become client script lines registered
' as a startup script, and dropdowns are refilled from lists that objOMan returns.
Imports System.Xml
Imports System.Web.UI
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

#Region " Create Params Fn"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four "|"-separated parts: menu id, screen id, menu path and
    ''' access rights. Each part comes from its query-string key when that is non-empty, otherwise
    ''' from FnRetPageHdnVal applied to the previous hidden value.
    ''' </summary>
    Private Function FnInitScrSessions()

        Try
            ' The old value is captured first because the assignments below overwrite the hidden
            ' field before the fallbacks read from it.
            Dim strOldKeyTag As String
            strOldKeyTag = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strOldKeyTag, MnuId) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strOldKeyTag, ScrId) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strOldKeyTag, MenuPath) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' The last part gets no trailing "|", so the string has exactly three separators.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strOldKeyTag, AccessRights)
            End If
            ' HdnStrTag is only overwritten when the access-rights part is non-empty; otherwise it
            ' keeps its earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, AccessRights)

            End If

        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Late-bound, so any control with a Checked property works; "Y" only when Checked is True,
    ''' else "N". A control without Checked raises an exception, which is rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only the exact string "Y" checks the control; "y", "" or any other value unchecks it.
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
    ''' Null handling is chosen by the type name, trimmed and compared case-insensitively: DBNull
    ''' becomes "" for String and 0 for Int16/Int32/Int64/Double. Line breaks are then stripped and
    ''' the result trimmed, e.g. "a" &amp; vbCrLf &amp; "b " returns "ab", and a numeric DBNull
    ''' returns "0" as a string.
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)

        Try
            StrType = UCase(Trim(StrType))
            Select Case StrType
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' A missing CHILD key means not a child page; "YES" and "NO" must match exactly, and any other
    ''' value leaves IsChildPage as it was. The result is kept in ViewState for postbacks.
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
    ''' Session keys are prefixed with the screen id, so several screens can keep their own entries.
    ''' Only when both the parent toolbar action and the "CALLED" key string exist is the action
    ''' copied to evOprtnTag and the keys unpacked. Neither entry is cleared here.
    ''' </summary>
    Private Function FnGetItAction()

        Try
            Dim strPageID As String
            strPageID = FnRetPageHdnVal(HdnPageQryStrVal.Value, ScrId)
            If Not Session(strPageID & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strPageID & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strPageID & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strPageID & "CALLED"))
                End If
            End If

        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) script line per row with a non-empty CTLID. The five flags
    ''' are lowercased, but the control id and focus target keep their case.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrRetProp As String = ""
            Dim intCnt As Integer
            For intCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim DR As DataRow = dsFlds.Tables("TBLOMTASK").Rows(intCnt)
                Dim StrCtlID As String = ""
                StrCtlID = Trim(FnChkDBNull(DR.Item("CTLID"), "String"))
                Dim strEnable As String = LCase(Trim(FnChkDBNull(DR.Item("ENABLE"), "String")))
                Dim strVisible As String = LCase(Trim(FnChkDBNull(DR.Item("VISIBLE"), "String")))
                Dim strReadOnly As String = LCase(Trim(FnChkDBNull(DR.Item("READONLY"), "String")))
                Dim strRowHide As String = LCase(Trim(FnChkDBNull(DR.Item("ROWHIDE"), "String")))
                Dim strClearCtl As String = LCase(Trim(FnChkDBNull(DR.Item("CLEARCTL"), "String")))
                Dim strFocusToCtrl As String = Trim(FnChkDBNull(DR.Item("FOCUSTOCTRL"), "String"))
                If Not StrCtlID = "" Then
                    StrRetProp = StrRetProp & "FnTaskGroupsProp('" & StrCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    If Not strFocusToCtrl = "" Then
                        ' Every row with a focus target calls SetFocus, and ViewState keeps only
                        ' the last one, so the last such row wins.
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                DR = Nothing
            Next
            FnOMTaskGroupsProp = StrRetProp
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The script is kept in ViewState either way. The second argument tells ProcRegStartOMTask
    ''' whether the "OMTask" key is already registered. An empty script registers nothing and leaves
    ''' the stored ViewState value unchanged.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrExecScript As String
            StrExecScript = FnOMTaskGroupsProp(dsFlds)
            If Not StrExecScript = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrExecScript
                    ProcRegStartOMTask(StrExecScript, False)
                Else
                    ViewState("OMTaskGroup") = StrExecScript
                    ProcRegStartOMTask(StrExecScript, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in the passed document. The return value is ResValue when that happened,
    ''' otherwise the original strCaptn.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnCaptnSet As Boolean = False
            Dim xmlCaptNodeList As XmlNodeList
            ' In VB a string compared with Nothing is compared with "", so an empty ResValue also
            ' skips the lookup.
            If ResValue <> Nothing Then
                Dim strPath As String
                Dim xmlNode As XmlNode
                strPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(strPath)
                If Not IsNothing(xmlNode) Then
                    xmlCaptNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCaptNodeList.Count > 0 Then
                        xmlCaptNodeList.Item(0).InnerText = ResValue
                        blnCaptnSet = True
                    End If
                End If
            End If
            If blnCaptnSet = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function


#Region " Update Field collection after VR executions"

    ''' <summary>
    ''' evOMSessionValue holds "key|value" pairs separated by commas. For example, "A|1,B|2" sets
    ''' Session("A")="1" and Session("B")="2". Empty entries and entries with an empty key are
    ''' skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim arrList(), strParams() As String
                Dim intCntr, intLen As Integer
                arrList = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intLen = arrList.Length - 1
                For intCntr = 0 To intLen
                    If arrList(intCntr) <> "" Then
                        ' The ReDim is replaced by the array FnSplit returns on the next line.
                        ReDim strParams(2)
                        ' Extra "|" parts are ignored. An entry with no "|" is
                        ' skipped. Keys and values cannot contain "," or "|".
                        strParams = FnSplit(arrList(intCntr), "|")
                        If strParams.Length > 1 AndAlso strParams(0) <> "" Then
                            Session(strParams(0)) = strParams(1)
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
    ''' Only these two control ids trigger a refill, with list purposes "TXNTYP" and "CY"; any other
    ''' id does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOTxnType" : Call FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID" : Call FnFillcombo(CBOTxnCyID, "CY")

            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' HdnDynTlBrChange holds "action#..." with the toolbar action first. On a normal pass, a
    ''' change recorded for a different action than ToolTxt is parked in ViewState and the hidden
    ''' field cleared. On the error-message pass it is restored only when its action equals the
    ''' current ToolTxt. For example, "E#x" with ToolTxt "N" is parked, then restored later if
    ''' ToolTxt is "E".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim arrDynTlBarChng() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    arrDynTlBarChng = Split(HdnDynTlBrChange.Value, "#")
                    If arrDynTlBarChng(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim strDetl() As String
                    strDetl = Split(ViewState("DynTlBar"), "#")
                    If strDetl(0) = ToolTxt.Value Then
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
        Try
            Dim dsData As DataSet
            Dim intCnt, intLen As Integer
            Dim strValue As String = "<Select>"
            Dim strTempValue As String = ""
            ' The timestamp is written before serializing so the list request carries the current
            ' date and time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            dsData = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            ' The selected value is read before Items.Clear so the selection can be reapplied
            ' after the refill.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strValue = ctrlName.SelectedItem.Text
                strTempValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' The list always starts with "<Select>" with value "", even when no rows come back.
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsData.Tables.Count > 0 Then
                With dsData.Tables(0)
                    If .Rows.Count > 0 Then
                        intLen = .Rows.Count - 1
                        For intCnt = 0 To intLen
                            ' A table with two or more columns uses column 0 as text and column 1
                            ' as value; with one column both come from column 0.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(intCnt).Item(0), .Rows(intCnt).Item(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(intCnt).Item(0), .Rows(intCnt).Item(0)))
                            End If
                        Next
                    End If
                End With
            End If
            ' A previously selected value that is not in the new list leaves nothing selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strTempValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strTempValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' KeyWords is split on StrSeperator. Parts 3, 4 and 5 fill the transaction number, transaction
    ''' id and business date. The loop is bounded by the array length, so a shorter string fills
    ''' fewer fields and a longer one ignores the extras.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim Intcnt, intlen As Integer
            Dim arrKeyWrd() As String
            arrKeyWrd = Split(KeyWords, StrSeperator)
            intlen = arrKeyWrd.Length - 1
            For Intcnt = 3 To intlen
                Select Case Intcnt
                    Case 3 : HDNIBTNo.Value = arrKeyWrd(3).ToString()
                    Case 4 : TXTFASTxnID.Text = arrKeyWrd(4).ToString()
                    Case 5 : LBLBusnDt.Text = arrKeyWrd(5).ToString()
                End Select
            Next
            If arrKeyWrd.Length > 2 Then
                Dim strRetToFld As String
                strRetToFld = arrKeyWrd(2)
                ' Part 2 is the toolbar action: "C" becomes "M", an empty part becomes "Z", and
                ' anything else is used as is. A string with fewer than three parts also gives
                ' "Z".
                Select Case strRetToFld
                    Case "C" : ToolTxt.Value = "M"
                    Case "" : ToolTxt.Value = "Z"
                    Case Else : ToolTxt.Value = arrKeyWrd(2)
                End Select
                ' A primary key left in Session by the calling page is copied with ACRONYM, the
                ' parent button is shown, and the toolbar action runs immediately. The key is then
                ' cleared so it is not reused, but only in this branch.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    Call FnToolbarActions(ToolTxt.Value, True)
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
    ''' Stores the first letter of the operation tag, preferring ViewState("OprtnTagTemp") over
    ''' evOprtnTag, with "G" mapped to "N". For example, "GX" stores "N" and "E1" stores "E".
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
    ''' Counterpart of FnAsgnSessionVar: a "V" screen type forces view mode, otherwise the stored
    ''' parent action is restored. The action is written to evOprtnTag and pushed into the dataset.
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
    ''' FnAssignToDataset must run before serializing so current control values are sent. Element 0
    ''' of the reply is returned as the status, and element 1 is parsed back into ColnEntVar and
    ''' dsFlds, with errors in StrRtnErrMsg. FnExecuteTask then runs on the updated fields.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as the next three methods. Each passes identical arguments to
    ''' FnFetchFrmDB, so any difference in what comes back depends only on the field values already
    ''' in dsFlds and ColnEntVar, such as evOprtnTag.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shares FnRetValues' fetch call and reply handling unchanged.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shares FnRetValues' fetch call and reply handling unchanged.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shares FnRetValues' fetch call and reply handling unchanged.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence through FnDeleteFrmDB. The reply is still parsed back into the field
    ''' collection before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            Dim strReadXML() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strReadXML = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strReadXML(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strReadXML(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
