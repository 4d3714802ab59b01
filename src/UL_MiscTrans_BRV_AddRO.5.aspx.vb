' Code-behind helpers for the UL_MiscTrans_BRV_AddRO page. They keep page context in hidden
' fields, ViewState and Session: a four-part pipe string built from the query string, the toolbar
' mode in ToolTxt, and key fields passed back from a calling screen. Task-group rows become client
' script calls, and drop-downs are filled from list data returned by objOMan. Each database
' wrapper follows the same order: FnAssignToDataset, stamp evDateTime, serialise ColnEntVar and
' dsFlds, call objOMan, then parse the reply's second element back into the same collections.
Imports System.Xml
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page

#Region "~~~~~~~~~~~~~~~ UL_MiscTrans_BRV_AddRO PRIVATE/PROTECTED/PUBLIC CLASS VARIABLES"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when
    ''' present, otherwise from the same position of the previous hidden value, so a postback
    ''' without a query string keeps the old context. A missing key yields Nothing, which VB
    ''' compares equal to "", so it also falls back. Example: a first request with MID=7, SCR=X,
    ''' MPT=a and ACR=Q gives "7|X|a|Q".
    ''' </summary>
    Private Function FnInitScrSessions()

        Try

            ' The old value must be captured first, because the next assignments overwrite the
            ' hidden field that the fallbacks read from.
            Dim strHldQryStr As String

            strHldQryStr = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then

                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"

            Else

                HdnPageQryStrVal.Value = FnRetPageHdnVal(strHldQryStr, 1) & "|"

            End If

            If Request.QueryString("SCR") <> "" Then

                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"

            Else

                HdnPageQryStrVal.Value += FnRetPageHdnVal(strHldQryStr, 2) & "|"

            End If

            If Request.QueryString("MPT") <> "" Then

                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"

            Else

                HdnPageQryStrVal.Value += FnRetPageHdnVal(strHldQryStr, 3) & "|"

            End If

            ' The last part gets no trailing pipe, so the string always splits into exactly four
            ' parts.
            If Request.QueryString("ACR") <> "" Then

                HdnPageQryStrVal.Value += Request.QueryString("ACR")

            Else

                HdnPageQryStrVal.Value += FnRetPageHdnVal(strHldQryStr, 4)

            End If

            ' HdnStrTag changes only when the ACR part is non-empty; otherwise it keeps its
            ' earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then

                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            End If

        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Reads Checked through late binding on Object and returns "Y" or "N". A control without a
    ''' Checked member fails at run time, and the exception is rethrown.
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
    ''' Only the exact string "Y" checks the control; "y", "", Nothing or any other value clears it.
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
    ''' Maps DBNull to "" for the String type name or to 0 for the listed numeric names; the type
    ''' name is trimmed and compared case-insensitively. CR/LF pairs and lone CR or LF are then
    ''' removed and the result is trimmed and returned as text. Example: " ab" &amp; vbCrLf &amp;
    ''' "cd " gives "abcd", and a DBNull with "Int32" gives "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)

        Try

            Select Case UCase(Trim(StrType))

                Case UCase("String")

                    If IsDBNull(strValue) = True Then strValue = ""

                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")

                    If IsDBNull(strValue) = True Then strValue = 0

            End Select

            strValue = Replace(strValue, Chr(13) & Chr(10), "")

            strValue = Replace(strValue, Chr(13), "")

            strValue = Replace(strValue, Chr(10), "")

            Return Trim(strValue)

        Catch

            Throw

        End Try

    End Function

    ''' <summary>
    ''' A missing CHILD key sets false, "YES" sets true and "NO" sets false. Any other value leaves
    ''' IsChildPage as it was. Every path ends at ExitProc, so the flag is always copied to
    ''' ViewState.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try

            If Request.QueryString("CHILD") Is Nothing Then

                IsChildPage = False

                GoTo ExitProc

            End If

            If Request.QueryString("CHILD") = "YES" Then

                IsChildPage = True

            ElseIf Request.QueryString("CHILD") = "NO" Then

                IsChildPage = False

            End If

ExitProc:

            ViewState("IsChildPage") = IsChildPage

        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Session keys are prefixed with the SCR part (position 2) of the page context string. Both
    ''' PrntTlBarAXN and CALLED must exist before the operation tag is set and the key fields are
    ''' restored.
    ''' </summary>
    Private Function FnGetItAction()

        Try

            Dim strKey As String

            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(strKey & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strKey & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strKey & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strKey & "CALLED"))
                End If
            End If


        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) script call per TBLOMTASK row with a non-empty CTLID,
    ''' separated by new lines, with the five flag columns lower-cased. Example: CTLID=TXTA and
    ''' ENABLE=N gives "FnTaskGroupsProp('TXTA','n',...)". With no qualifying rows, strHold stays
    ''' Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String

        Dim IntCtr As Integer
        Dim StrModDb As String
        Dim Focus As String
        Dim strCtlID As String
        Dim strEnable As String
        Dim strVisible As String
        Dim strReadOnly As String
        Dim strRowHide As String
        Dim strClearFld As String
        Dim strHold As String

        Try

            For IntCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1

                With dsFlds.Tables("TBLOMTASK").Rows(IntCtr)

                    StrModDb = ""

                    strCtlID = Trim(FnChkDBNull(.Item("CTLID"), "String"))

                    strEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))

                    strVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))

                    strReadOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))

                    strRowHide = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))

                    strClearFld = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))

                    Focus = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))

                    If strCtlID <> "" Then

                        strHold = strHold & StrModDb & "FnTaskGroupsProp('" & strCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearFld & "')" & vbNewLine

                        ' Every row with a focus target calls SetFocus, and ViewState keeps the
                        ' last one, so the last such row decides the stored focus control.
                        If Focus <> "" Then

                            ViewState("FocusToCtrl") = Focus

                            SetFocus(Focus)

                        End If

                    End If

                End With

            Next IntCtr

            Return strHold

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The script is stored in ViewState in both branches. The only difference is the second
    ''' argument to ProcRegStartOMTask, which is True when a startup script named "OMTask" is
    ''' already registered. A Nothing result compares equal to "", so nothing is registered then.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)

        Try

            Dim strHld As String

            strHld = FnOMTaskGroupsProp(dsFlds)

            If strHld <> "" Then

                If IsStartupScriptRegistered("OMTask") = False Then

                    ViewState("OMTaskGroup") = strHld

                    ProcRegStartOMTask(strHld, False)

                Else

                    ViewState("OMTaskGroup") = strHld

                    ProcRegStartOMTask(strHld, True)

                End If

            End If

        Catch
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table node whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in xmlDoc. On success it returns ResValue; otherwise it returns strCaptn
    ''' unchanged. An empty ResValue compares equal to Nothing, so it never overwrites a caption.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String

        Dim strPath As String
        Dim XmlNod As XmlNode
        Dim XmlNodLst As XmlNodeList
        Dim blnRtnValue As Boolean = False

        Try

            If ResValue <> Nothing Then

                strPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"

                XmlNod = xmlDoc.SelectSingleNode(strPath)

                If IsNothing(XmlNod) = False Then

                    XmlNodLst = XmlNod.ParentNode.SelectNodes("PageCtlCaption")

                    If XmlNodLst.Count > 0 Then

                        XmlNodLst(0).InnerText = ResValue

                        blnRtnValue = True

                    End If

                End If

            End If

            If blnRtnValue = True Then

                Return ResValue

            Else

                Return strCaptn

            End If

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Parses evOMSessionValue as comma-separated key|value pairs into Session. Example: "A|1,,B|"
    ''' sets Session("A")="1" and Session("B")="", and skips the empty entry. A pair needs at least
    ''' two parts and a non-empty key, and parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Dim strSesBuilder() As String
        Dim strHash() As String
        Dim IntCntr As Integer

        Try

            If FnRtnColValue("evOMSessionValue") <> "" Then

                strSesBuilder = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                For IntCntr = 0 To strSesBuilder.Length - 1

                    If strSesBuilder(IntCntr) <> "" Then

                        ReDim strHash(2)

                        strHash = FnSplit(strSesBuilder(IntCntr), "|")

                        If strHash.Length > 1 AndAlso strHash(0) <> "" Then

                            Session(strHash(0)) = strHash(1)

                        End If

                    End If

                Next

            End If

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Uses the VB Split, which returns a one-element array holding "" for empty input rather than
    ''' an empty array.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()

        Try

            Return Split(Value, Splitter)

        Catch

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Only these two control IDs trigger a refill; any other ID does nothing.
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
    ''' Moves the dynamic toolbar change between the hidden field and ViewState, keyed by its first
    ''' "#" segment compared with the mode in ToolTxt. Normally a change whose mode differs from the
    ''' current one is parked in ViewState and the field is cleared. With IsFrmErrMsg set, a parked
    ''' change whose mode matches the current one is restored and the parked copy is cleared.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)

        Try

            Dim strDynTlBar() As String

            Dim strDynTlBarChng() As String

            If IsFrmErrMsg = False Then

                If HdnDynTlBrChange.Value <> "" Then

                    strDynTlBar = Split(HdnDynTlBrChange.Value, "#")

                    If strDynTlBar(0) <> ToolTxt.Value Then

                        ViewState("DynTlBar") = HdnDynTlBrChange.Value

                        HdnDynTlBrChange.Value = ""

                    End If

                End If

            Else

                If ViewState("DynTlBar") <> "" Then

                    strDynTlBarChng = Split(ViewState("DynTlBar"), "#")

                    If strDynTlBarChng(0) = ToolTxt.Value Then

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
    ''' Stamps evDateTime, then asks objOMan for the list named by strPurpose using the serialised
    ''' page data. It remembers the current selection and rebuilds the items behind a
    ''' "&lt;Select&gt;" placeholder with value "".
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Dim dsList As DataSet
        Dim IntCnt As Integer
        Dim IntMaxLen As Integer
        Dim StrValue As String = "<Select>"
        Dim StrSelcValue As String = ""

        Try

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            dsList = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")

            If Not IsNothing(ctrlName.SelectedItem) Then

                StrValue = ctrlName.SelectedItem.Text

                StrSelcValue = ctrlName.SelectedItem.Value

            End If

            ctrlName.Items.Clear()

            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If dsList.Tables.Count > 0 Then

                Dim drList As DataTable

                drList = dsList.Tables(0)

                If drList.Rows.Count > 0 Then

                    For IntCnt = 0 To drList.Rows.Count - 1

                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column is used for both.
                        If drList.Columns.Count > 1 Then

                            ctrlName.Items.Add(New ListItem(CStr(drList.Rows(IntCnt).Item(0)), CStr(drList.Rows(IntCnt)(1))))

                        Else

                            ctrlName.Items.Add(New ListItem(CStr(drList.Rows(IntCnt).Item(0)), CStr(drList.Rows(IntCnt)(0))))

                        End If


                    Next

                End If

                drList = Nothing

            End If

            ' Reselects the earlier value if it still exists. When nothing was selected before, ""
            ' matches the placeholder, so the placeholder is selected.
            Dim itmSelc As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(StrSelcValue, "String"))

            If Not IsNothing(itmSelc) Then itmSelc.Selected = True

        Catch

            Throw

        End Try

    End Function

    ''' <summary>
    ''' Splits the CALLED session string by StrSeperator. Parts 3, 4 and 5 fill HDNIBTNo,
    ''' TXTFASTxnID and LBLBusnDt, and the loop bound leaves a field untouched when its part is
    ''' absent. Part 2 sets the mode: "C" becomes "M", "" becomes "Z", and any other value is
    ''' copied. Fewer than three parts also give "Z".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim MyStrHash() As String
        Dim MyIntCtr As Integer

        Try

            MyStrHash = Split(KeyWords, StrSeperator)

            For MyIntCtr = 3 To MyStrHash.Length - 1

                Select Case MyIntCtr

                    Case 3

                        HDNIBTNo.Value = MyStrHash(3).ToString

                    Case 4

                        TXTFASTxnID.Text = MyStrHash(4).ToString

                    Case 5

                        LBLBusnDt.Text = MyStrHash(5).ToString

                End Select

            Next MyIntCtr

            If MyStrHash.Length > 2 Then

                Select Case MyStrHash(2)

                    Case "C"

                        ToolTxt.Value = "M"

                    Case ""

                        ToolTxt.Value = "Z"

                    Case Else

                        ToolTxt.Value = MyStrHash(2)

                End Select

                ' A pending PRIMARYKEY shows the parent button and runs the toolbar action for the
                ' new mode. It is cleared afterwards so the handoff is used only once.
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
    ''' Records the first letter of the operation tag, preferring ViewState("OprtnTagTemp") over
    ''' evOprtnTag, as ParentPgAction, with "G" mapped to "N". Example: "GX" gives "N" and "MX"
    ''' gives "M". FnRetSessionVar reads this value back.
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

    Public Function FnRetSessionVar()
        Try

            ' A screen type of "V" forces mode "V"; otherwise the mode comes from ParentPgAction.
            ' The chosen mode is then pushed into evOprtnTag and the dataset.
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
    ''' Shared wrapper order: page values go into the dataset before serialising. The reply must
    ''' have at least two elements: element 1 is parsed back into ColnEntVar and dsFlds, and element
    ''' 0 is returned to the caller.
    ''' </summary>
    Public Function FnSaveValues()
        Dim strSaveReturn() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strSaveReturn = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strSaveReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strSaveReturn(0)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same order as the save wrapper, but calls FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String

        Dim strSaveReturn() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strSaveReturn = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strSaveReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strSaveReturn(0)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The call is identical to FnRetValues, so the request differs only by what the caller has
    ''' already placed in ColnEntVar and dsFlds.
    ''' </summary>
    Public Function FnGetUnauthorised() As String

        Dim strGetUnauthorised() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strGetUnauthorised = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strGetUnauthorised(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strGetUnauthorised(0)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The call is identical to FnRetValues; only the data prepared by the caller changes the
    ''' result.
    ''' </summary>
    Public Function FnGetHistoryValues() As String

        Dim strGetHistory() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strGetHistory = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strGetHistory(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strGetHistory(0)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The call is identical to FnRetValues; only the data prepared by the caller changes the
    ''' result.
    ''' </summary>
    Public Function FnGetDraftValues() As String

        Dim strGetDraftValues() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strGetDraftValues = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strGetDraftValues(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strGetDraftValues(0)

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Same order as the save wrapper, but calls FnDeleteFrmDB, and the reply is still parsed back
    ''' into dsFlds.
    ''' </summary>
    Public Function FnDeleteValues() As String

        Dim strDeleteReturn() As String

        Try

            FnAssignToDataset()

            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            strDeleteReturn = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(strDeleteReturn(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            Return strDeleteReturn(0)

        Catch
            Throw
        End Try

    End Function

#End Region


End Class
End Namespace
