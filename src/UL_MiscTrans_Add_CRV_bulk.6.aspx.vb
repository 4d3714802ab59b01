' Helper routines for a bulk transaction entry page, kept in one partial page class that shares
' state with the rest of the page: hidden fields, ViewState, Session, the entity collection
' ColnEntVar and the field DataSet dsFlds. FnInitScrSessions first builds a four-field "|" value
' in HdnPageQryStrVal, and later lookups such as FnGetItAction read the screen ID from it. Rows
' from TBLOMTASK become client script calls that are registered at startup. Dropdowns are refilled
' from list data fetched through objOMan. The save, fetch and delete routines all follow one
' sequence: copy the form into the dataset, stamp evDateTime, serialise through objXmlMsg, call
' objOMan, read the reply back, then run FnExecuteTask(False).
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Web.Script.Serialization
Imports System
Imports System.Data
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.SqlClient
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV_bulk
    Inherits System.Web.UI.Page

#Region "Generated Code"

#End Region

#Region " Page level Variable(s) declaration for XML Read/Write, Page Specific Use "

    '---------------------------------------------------------------------------------------------------------
    '--Below Variables are used  to do Read and Write XML. Using these variables we can do 
    '--Write XML and Read XML. Even these data will get used in Saving data to DB by Web Service 
    '---------------------------------------------------------------------------------------------------------


    '---------------------------------------------------------------------------------------------------------
    '---End of XML related Variable(s) declaration SECTION
    '---------------------------------------------------------------------------------------------------------


#End Region

#Region " START :: PAGE LEVEL Method Declarations "

    '---------------------------------------------------------------------------------------------------------
    '  All the Page Level Method Declarations goes here.
    '---------------------------------------------------------------------------------------------------------
    Private Function FnInitScrSessions()
        ' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each field comes from the query string
        ' when it is present, and otherwise from the same position of the previous hidden value.
        ' Example: "?MID=5&SCR=X" gives "5|X|" followed by fallbacks 3 and 4 taken from the old
        ' value.
        Try
            ' The old value is captured before it is overwritten, because every fallback below
            ' reads from it.
            Dim strQryStrTemp As String = HdnPageQryStrVal.Value
            ' A missing key returns Nothing, and VB treats Nothing as equal to "", so a missing
            ' key and an empty key both take the fallback.
            If (Request.QueryString("MID") <> "") Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strQryStrTemp, 1) & "|"
            End If
            If (Request.QueryString("SCR") <> "") Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strQryStrTemp, 2) & "|"
            End If
            If (Request.QueryString("MPT") <> "") Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strQryStrTemp, 3) & "|"
            End If
            If (Request.QueryString("ACR") <> "") Then
                ' The fourth field gets no trailing "|", so the built value always holds exactly
                ' three separators.
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strQryStrTemp, 4)
            End If
            ' HdnStrTag is overwritten only when the fourth field is non-empty, so a blank ACR
            ' keeps its earlier tag.
            If (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "") Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Late-bound, so any control with a Checked property works. It returns "Y" when checked and
    ''' "N" otherwise, which is the inverse of FnSetBlnValue.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If (Ctrl.Checked = True) Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch
            Throw
        End Try
    End Function


    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only an exact "Y" checks the control; "y", "" and any other value uncheck it.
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
    ''' The type name is trimmed and compared case-insensitively. DBNull becomes "" for String and 0
    ''' for the numeric types. Line breaks are then stripped and the result is trimmed, so the value
    ''' comes back as a string: DBNull with "Int32" gives "0", and " ab" &amp; CrLf &amp; "cd "
    ''' gives "abcd".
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
            strValue = Replace(strValue, ControlChars.CrLf, "")
            strValue = Replace(strValue, ControlChars.Cr, "")
            strValue = Replace(strValue, ControlChars.Lf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Without a CHILD key the page is not a child page. "YES" and "NO" must match exactly; any
    ''' other value leaves IsChildPage as it was. The result is kept in ViewState for later
    ''' postbacks.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If (Request.QueryString("CHILD") Is Nothing) Then
                IsChildPage = False
            ElseIf (Request.QueryString("CHILD") = "YES") Then
                IsChildPage = True
            ElseIf (Request.QueryString("CHILD") = "NO") Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The screen ID is field 2 of HdnPageQryStrVal, so FnInitScrSessions must run first. Work
    ''' happens only when both the "PrntTlBarAXN" and "CALLED" session entries exist for that screen
    ''' ID. The parent's toolbar action then becomes evOprtnTag, and the CALLED string is unpacked
    ''' into the key fields.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim ScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(ScreenID & "PrntTlBarAXN") Is Nothing = False) Then
                If (Session(ScreenID & "CALLED") Is Nothing = False) Then
                    FnChangeColValues("evOprtnTag", Session(ScreenID & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(ScreenID & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' For each TBLOMTASK row with a non-empty CTLID, one script line is appended:
    ''' FnTaskGroupsProp('id','enable','visible','readonly','rowhide','clear'), with the flag
    ''' columns lower-cased. Example: CTLID=TXTA, ENABLE=Y, VISIBLE=N gives
    ''' FnTaskGroupsProp('TXTA','y','n',...). Rows with a blank CTLID are skipped. If no row
    ''' qualifies, the result stays Nothing.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim TaskGrpRowCnt As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim strOMTaskGroupRetStr As String
            Dim OMTaskRow As DataRow
            Dim strCtrlID, strVisible, strEnabled, strROnly, strRowHide, strClearCtrl, strFocusToCtrl As String

            For iTskGrpCtr As Integer = 0 To TaskGrpRowCnt
                OMTaskRow = dsFlds.Tables("TBLOMTASK").Rows(iTskGrpCtr)
                strCtrlID = ""
                strCtrlID = Trim(FnChkDBNull(OMTaskRow("CTLID"), "String"))
                strEnabled = LCase(Trim(FnChkDBNull(OMTaskRow("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(OMTaskRow("VISIBLE"), "String")))
                strROnly = LCase(Trim(FnChkDBNull(OMTaskRow("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(OMTaskRow("ROWHIDE"), "String")))
                strClearCtrl = LCase(Trim(FnChkDBNull(OMTaskRow("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(OMTaskRow("FOCUSTOCTRL"), "String"))

                If strCtrlID <> "" Then
                    strOMTaskGroupRetStr &= "FnTaskGroupsProp('" & strCtrlID & "','" & strEnabled & "','" & strVisible & "','" & strROnly & "','" & strRowHide & "','" & strClearCtrl & "')" & ControlChars.CrLf
                    ' Every non-empty FOCUSTOCTRL overwrites ViewState and calls SetFocus again,
                    ' so the last qualifying row decides the focus.
                    If (strFocusToCtrl <> "") Then
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                OMTaskRow = Nothing
            Next
            Return strOMTaskGroupRetStr
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Script is registered only when at least one line was produced; Nothing compares equal to ""
    ''' here. Both branches store the script in ViewState. The flag passed to ProcRegStartOMTask
    ''' tells it whether an "OMTask" startup script is already registered.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTaskGroupRetStr As String = FnOMTaskGroupsProp(dsFlds)
            If (strOMTaskGroupRetStr <> "") Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTaskGroupRetStr
                    ProcRegStartOMTask(strOMTaskGroupRetStr, False)
                Else
                    ViewState("OMTaskGroup") = strOMTaskGroupRetStr
                    ProcRegStartOMTask(strOMTaskGroupRetStr, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the first DETAIL/Table whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption with ResValue, changing xmlDoc in place. It returns ResValue only if a
    ''' caption was replaced; otherwise it returns strCaptn unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnReplace As Boolean = False
            Dim strXPath As String
            Dim NodCapTn As XmlNode
            Dim NodCapTnLst As XmlNodeList

            ' In VB, "" equals Nothing, so an empty ResValue also skips the lookup and keeps the
            ' old caption.
            If ResValue <> Nothing Then
                strXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                NodCapTn = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(NodCapTn) Then
                    NodCapTnLst = NodCapTn.ParentNode.SelectNodes("PageCtlCaption")
                    If NodCapTnLst.Count > 0 Then
                        NodCapTnLst.Item(0).InnerText = ResValue
                        blnReplace = True
                    End If
                End If
            End If

            If blnReplace = True Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue is read as "key|value" pairs joined by ",". For "A|1,B|2,|3,C,D|4|5",
    ''' Session("A")="1", Session("B")="2" and Session("D")="4". "|3" is dropped because its key is
    ''' empty, "C" is dropped because it has no value, and any parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim iLoop, iPreCount As Integer
            Dim arrSessValues(), arrEachKeyPair(), arrEachKeyVal() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                arrSessValues = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                iPreCount = arrSessValues.Length - 1
                For iLoop = 0 To iPreCount
                    If arrSessValues(iLoop) <> "" Then
                        ReDim arrEachKeyVal(2)
                        arrEachKeyVal = FnSplit(arrSessValues(iLoop), "|")
                        If arrEachKeyVal.Length > 1 AndAlso arrEachKeyVal(0) <> "" Then
                            Session(arrEachKeyVal(0)) = arrEachKeyVal(1)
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
    ''' Maps a control ID to its list purpose and refills that dropdown. Unknown IDs do nothing.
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
    ''' HdnDynTlBrChange holds a "#"-separated value whose first field is compared with the current
    ''' toolbar action. On the normal path, a value whose action differs from ToolTxt is parked in
    ''' ViewState("DynTlBar") and the hidden field is cleared. On the error path, the parked value
    ''' is restored only when its action equals ToolTxt, and the parking slot is then emptied.
    ''' Example: "M#..." parked while ToolTxt is "V" comes back after an error when ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim strDynTblBarDet() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    strDynTblBarDet = Split(HdnDynTlBrChange.Value, "#")
                    If strDynTblBarDet(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    strDynTblBarDet = Split(ViewState("DynTlBar"), "#")
                    If strDynTblBarDet(0) = ToolTxt.Value Then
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
    ''' Requests list items for strPurpose by serialising the current entity state, and converts the
    ''' XML reply into a DataSet. It then rebuilds the list with a "&lt;Select&gt;" placeholder of
    ''' value "" and re-selects the previous value if that value is still offered.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As System.Web.UI.WebControls.DropDownList, ByVal strPurpose As String)
        Try

            Dim strStartCtl As String = "<Select>"
            Dim strStartCtlValue As String = ""
            Dim selValue As String
            Dim dsListItem As DataSet
            Dim DtLstItem As DataTable
            Dim iRows As Integer
            Dim iLoop As Integer

            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day. The same format is used before every objOMan call in this class.
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            dsListItem = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")

            ' The current selection is captured before Items.Clear, because clearing the list
            ' discards it.
            If IsNothing(ctrlName.SelectedItem) = False Then
                strStartCtl = ctrlName.SelectedItem.Text
                strStartCtlValue = ctrlName.SelectedItem.Value
            End If


            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsListItem.Tables.Count > 0 Then
                DtLstItem = dsListItem.Tables(0)

                If DtLstItem.Rows.Count > 0 Then
                    iRows = DtLstItem.Rows.Count - 1
                    For iLoop = 0 To iRows
                        ' A two-column result gives text from column 0 and value from column 1. A
                        ' single-column result uses column 0 for both.
                        If DtLstItem.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(DtLstItem.Rows(iLoop)(0), DtLstItem.Rows(iLoop)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(DtLstItem.Rows(iLoop)(0), DtLstItem.Rows(iLoop)(0)))
                        End If
                    Next
                End If
                DtLstItem = Nothing
            End If


            ' If the old value is gone, nothing is explicitly selected and the placeholder, as the
            ' first item, shows. An old value of "" matches the placeholder itself.
            Dim selItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strStartCtlValue, "String"))
            If IsNothing(selItem) = False Then
                selItem.Selected = True
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' KeyWords is split on StrSeperator. Fields 3, 4 and 5 fill HDNIBTNo, TXTFASTxnID and
    ''' LBLBusnDt, and field 2 picks the toolbar action. Example: fields a, b, C, 77, T1 set
    ''' HDNIBTNo "77" and TXTFASTxnID "T1", leave LBLBusnDt unchanged, and set ToolTxt "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)


        Dim StrSplit() As String
        Dim LoopCnt As Integer
        Dim counter As Integer

        Try
            StrSplit = Split(KeyWords, StrSeperator)

            LoopCnt = StrSplit.Length - 1

            ' Looping from 3 up to the last index, with a Select, assigns only the fields that
            ' exist, so short strings raise no index error.
            For counter = 3 To LoopCnt
                Select Case counter
                    Case 3
                        HDNIBTNo.Value = StrSplit(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = StrSplit(4).ToString()
                    Case 5
                        LBLBusnDt.Text = StrSplit(5).ToString()
                End Select
            Next

            If StrSplit.Length > 2 Then


                ' "C" maps to "M", an empty action maps to "Z", and any other action passes
                ' through unchanged.
                Select Case StrSplit(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = StrSplit(2)
                End Select
                ' PRIMARYKEY is used once. It is copied into the hidden field, the toolbar action
                ' is run with it, and then the session entry is cleared in every case, so a later
                ' call does not reapply it.
                If Session("PRIMARYKEY") Is Nothing = False Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ' Fewer than three fields falls back to action "Z".
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first character of the operation tag for the parent page.
    ''' ViewState("OprtnTagTemp") is preferred when set, otherwise evOprtnTag is used. "G" is stored
    ''' as "N": "GET" gives "N", while "M1" gives "M".
    ''' </summary>
    Public Function FnAsgnSessionVar()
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

    ''' <summary>
    ''' Counterpart of FnAsgnSessionVar. Screen type "V" forces action "V"; otherwise the parent
    ''' action is read back from Session. The action is then written to evOprtnTag and pushed into
    ''' the dataset.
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
    ''' The form is copied into the dataset first, so the serialised XML carries the current values.
    ''' The reply string RecCount(1) is handed to FuncGetXMLString with ColnEntVar and dsFlds,
    ''' RecCount(0) is returned, and FnExecuteTask(False) runs last.
    ''' </summary>
    Public Function FnSaveValues()
        Dim RecCount() As String

        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = RecCount(0)
            FnExecuteTask(False)


        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Dim RecCount() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = RecCount(0)

            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same body and arguments as FnRetValues. Any difference in the result comes from state
    ''' already set in ColnEntVar or dsFlds before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Dim RecCount() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = RecCount(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues. What is returned depends on the state in ColnEntVar and
    ''' dsFlds at call time.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Dim RecCount() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = RecCount(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues. The draft selection must already be reflected in the
    ''' entity state before this is called.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Dim RecCount() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = RecCount(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnDeleteFrmDB. RecCount(0) is returned, and
    ''' FnExecuteTask(False) runs after the reply has been read back.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Dim RecCount() As String
        Try

            FnAssignToDataset()
            FnChangeColValues("evDateTime", (Format((Now.Date), Global_asax.DateFormat)) & "  " & (Now.TimeOfDay.ToString), False)
            RecCount = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(RecCount(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = RecCount(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function



#End Region

End Class
End Namespace
