' Keeps the screen's context in a pipe-separated hidden field built from the query string, and
' uses session entries keyed by the screen ID to pass the toolbar action and key fields from a
' parent page. Rows from a TBLOMTASK table become client-side FnTaskGroupsProp calls that are
' registered as a startup script. Drop-down lists are refilled from lists fetched through objOMan.
' A family of wrappers moves the form data to and from the database the same way: copy the form
' into dsFlds, stamp evDateTime, send the XML, parse the reply back into the same objects, then
' run FnExecuteTask. FnInitScrSessions must run before anything that reads screen slot 2, such as
' FnGetItAction.
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page

#Region "FASTLink Procedures"
    ''' <summary>
    ''' Builds HdnPageQryStrVal as four slots in the fixed order MID|SCR|MPT|ACR. Each slot takes
    ''' its query-string value when one is present; otherwise it keeps whatever FnRetPageHdnVal
    ''' returns for that position of the previous hidden value, so the context survives postbacks
    ''' whose URL lacks the keys. For example, MID=1, SCR=2, MPT=3 and ACR=4 give "1|2|3|4".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrOldQryStrVal As String = HdnPageQryStrVal.Value
            ' A missing key yields Nothing, which VB compares equal to "", so an absent key and an
            ' empty key both take the Else branch.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrOldQryStrVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryStrVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryStrVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' The last slot gets no trailing separator, so the finished value always has
                ' exactly three pipes.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryStrVal, 4)
            End If
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                ' HdnStrTag is only overwritten when slot 4 is non-empty, so an empty slot leaves
                ' any earlier tag in place.
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            ' Bare Throw rethrows the original exception with its stack trace intact; every method
            ' here uses this same Try/Catch pattern, so errors always reach the caller.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads Checked through late binding and maps it to "Y" or "N"; a control without a Checked
    ''' property fails at run time.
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
    ''' Only the exact string "Y" checks the control; "y", "" and any other value uncheck it.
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
    ''' DBNull becomes "" for a String type name and 0 for Int16, Int32, Int64 or Double; the name
    ''' is trimmed and matched case-insensitively. The value then has all line breaks removed and is
    ''' trimmed, and it comes back as a string, so a null number returns "0". For example, " ab"
    ''' &amp; vbCrLf &amp; "cd " becomes "abcd".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' Line breaks are deleted rather than replaced by spaces, so "x" & vbCrLf & "y"
            ' becomes "xy".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' CHILD=YES sets IsChildPage to True, and a missing CHILD or CHILD=NO sets it to False. Any
    ''' other value leaves IsChildPage unchanged. The result goes into ViewState so it survives
    ''' postbacks.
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
    ''' Uses the screen ID in slot 2 as a prefix for the session keys. Only when both
    ''' &lt;screen&gt;PrntTlBarAXN and &lt;screen&gt;CALLED exist does it copy the parent's toolbar
    ''' action into evOprtnTag and pass the CALLED string to ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrScrId & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScrId & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrScrId & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrScrId & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) call per TBLOMTASK row that has a non-empty CTLID, each call
    ''' ending with a newline. CTLID is kept as written, and the five flags are lower-cased. A row
    ''' with an empty CTLID is skipped entirely, including its focus target. When several rows name
    ''' a focus control, SetFocus runs for each of them and ViewState keeps the last. If no row
    ''' qualifies, the result is Nothing, which callers compare equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrTskScripts As String
            Dim intCount, intDsRwCnt As Integer
            Dim Action, EnblCtrl, HideCtrl, RdOnlyCtrl, RwHdCtrl, ClrCtrl, FocusToCtrl As String
            Dim DSrow As DataRow
            ' For an empty table this is -1, so the loop body never runs.
            intDsRwCnt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For intCount = 0 To intDsRwCnt
                DSrow = dsFlds.Tables("TBLOMTASK").Rows(intCount)
                Action = ""
                Action = Trim(FnChkDBNull(DSrow.Item("CTLID"), "String"))
                EnblCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ENABLE"), "String")))
                HideCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("VISIBLE"), "String")))
                RdOnlyCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("READONLY"), "String")))
                RwHdCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ROWHIDE"), "String")))
                ClrCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(DSrow.Item("FOCUSTOCTRL"), "String"))
                If Action <> "" Then
                    ' For example, CTLID "TXTA" with ENABLE "Y" and the other columns empty
                    ' produces FnTaskGroupsProp('TXTA','y','','','','').
                    StrTskScripts = StrTskScripts & "FnTaskGroupsProp('" & _
                        Action & "','" & EnblCtrl & "','" & HideCtrl & "','" & _
                        RdOnlyCtrl & "','" & RwHdCtrl & "','" & ClrCtrl & "')" & vbNewLine
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                DSrow = Nothing
            Next
            Return StrTskScripts
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The script is saved in ViewState("OMTaskGroup") in both branches. The second argument to
    ''' ProcRegStartOMTask is True only when a startup script named "OMTask" is already registered.
    ''' An empty script registers nothing.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTskScripts As String
            StrTskScripts = FnOMTaskGroupsProp(dsFlds)
            If StrTskScripts <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, False)
                Else
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When ResValue is given, finds the DETAIL/Table node whose PageCtlName equals StrName,
    ''' overwrites its first PageCtlCaption with ResValue, and returns ResValue. If no such node or
    ''' caption exists, xmlDoc is unchanged and strCaptn is returned. Because a String compared with
    ''' Nothing equals "", an empty ResValue counts as absent.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, _
                                 ByVal strCaptn As String, _
                                 ByVal StrName As String, _
                                 ByVal ResValue As String) As String
        Try
            Dim nodPgeCtls As System.Xml.XmlNodeList
            Dim nodPgeCtl As System.Xml.XmlNode
            Dim Value As String
            Dim cvalue As Boolean = False
            'Multilingual Display Message
            If ResValue <> Nothing Then
                Value = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                nodPgeCtl = xmlDoc.SelectSingleNode(Value)
                If Not IsNothing(nodPgeCtl) Then
                    nodPgeCtls = nodPgeCtl.ParentNode.SelectNodes("PageCtlCaption")
                    If nodPgeCtls.Count > 0 Then
                        nodPgeCtls.Item(0).InnerText = ResValue
                        cvalue = True
                    End If
                End If
            End If
            If cvalue = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated key|value pairs, and each pair with a non-empty key
    ''' sets that session entry. For example, "A|1,B|2,|3,C" sets Session("A")="1" and
    ''' Session("B")="2". The pair "|3" is skipped because its key is empty, and "C" is skipped
    ''' because it has no value. Any parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            Dim parameters() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                whereArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intSessVarCount = whereArray.Length - 1
                For IntCount = 0 To intSessVarCount
                    If whereArray(IntCount) <> "" Then
                        ReDim parameters(2)
                        parameters = FnSplit(whereArray(IntCount), "|")
                        If parameters.Length > 1 AndAlso parameters(0) <> "" Then
                            Session(parameters(0)) = parameters(1)
                        End If
                    End If
                Next IntCount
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
    ''' Only two control IDs trigger work here: CBOTxnType is filled with the TXNTYP list and
    ''' CBOTxnCyID with the CY list. Any other ID does nothing.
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
    ''' Moves the dynamic-toolbar string between the hidden field and ViewState, using its first
    ''' #-separated field as the mode it was made for. On a normal call, a value whose mode differs
    ''' from ToolTxt is parked in ViewState and the field is cleared. On an error-message call, the
    ''' parked value is restored once its mode matches ToolTxt again. For example, "M#..." is parked
    ''' while ToolTxt is "V" and restored when ToolTxt is back to "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrCompare() As String
            Dim HdnStrCompare() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrCompare = Split(HdnDynTlBrChange.Value, "#")
                    If StrCompare(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    HdnStrCompare = Split(ViewState("DynTlBar"), "#")
                    If HdnStrCompare(0) = ToolTxt.Value Then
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
    ''' Stamps evDateTime and then fetches the strPurpose list as XML, turning it into a DataSet.
    ''' The list is rebuilt with a leading "&lt;Select&gt;" item whose value is "". Each row's first
    ''' column becomes the item text, and its second column becomes the value; when there is only
    ''' one column, that column serves as both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim Ds As DataSet
            Dim strSelect As String = "<Select>"
            Dim strSelectedValue As String = ""
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            Dim dsItemList As DataTable
            ' The old selection is captured before Items.Clear so it can be reselected by value
            ' afterwards. If that value is no longer in the list, no item is explicitly selected.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelect = ctrlName.SelectedItem.Text
                strSelectedValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If Ds.Tables.Count > 0 Then
                dsItemList = Ds.Tables(0)
                If dsItemList.Rows.Count > 0 Then
                    Dim nCount As Integer
                    For nCount = 0 To dsItemList.Rows.Count - 1
                        If dsItemList.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(0)))
                        End If
                    Next
                End If
                dsItemList = Nothing
            End If
            Dim selItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String"))
            If Not IsNothing(selItem) Then selItem.Selected = True

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Fields 3, 4 and 5 fill HDNIBTNo, TXTFASTxnID and LBLBusnDt,
    ''' but only for indexes that exist. Field 2 is the mode: "C" becomes "M", "" becomes "Z", and
    ''' anything else is used as is; with fewer than three fields the mode is "Z". For example, the
    ''' fields x, y, C, 7 give ToolTxt "M" and HDNIBTNo "7".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            whereArray = Split(KeyWords, StrSeperator)
            intSessVarCount = whereArray.Length - 1
            For IntCount = 3 To intSessVarCount
                Select Case IntCount
                    Case 3
                        HDNIBTNo.Value = whereArray(3).ToString
                    Case 4
                        TXTFASTxnID.Text = whereArray(4).ToString
                    Case 5
                        LBLBusnDt.Text = whereArray(5).ToString
                End Select
            Next
            If whereArray.Length > 2 Then
                Select Case whereArray(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = whereArray(2)
                End Select
                ' A pending PRIMARYKEY loads the parent key, shows BtnParent and replays the
                ' toolbar action. It is cleared after any string with at least three fields, so it
                ' is consumed at most once.
                If Not Session("PRIMARYKEY") Is Nothing Then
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
    ''' Records the first letter of the operation tag as ParentPgAction, preferring
    ''' ViewState("OprtnTagTemp") over evOprtnTag and recording "G" as "N". For example, "GX" gives
    ''' "N" and "MX" gives "M". FnRetSessionVar reads the value back.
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
    ''' Screen type "V" always forces ToolTxt to "V"; otherwise the saved ParentPgAction is
    ''' restored. The mode is then written to evOprtnTag before FnAssignToDataset runs.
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

#Region "FAS.OM CODE"

    ''' <summary>
    ''' Copies the form into dsFlds first, so the XML sent by FnSetToDB carries the current values.
    ''' The reply must have at least two elements: element 1 is parsed back and element 0 is
    ''' returned as the result.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is parsed into the same ColnEntVar and dsFlds that were sent, so the
            ' values the server returns replace the page's copy before FnExecuteTask runs.
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' The four fetch wrappers call FnFetchFrmDB with identical arguments, so any difference in
    ''' what they return comes only from the values already in ColnEntVar and dsFlds when each is
    ''' called.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has the same shape as the save and fetch wrappers but calls FnDeleteFrmDB, and it also
    ''' reloads the returned XML into dsFlds before FnExecuteTask(False).
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
