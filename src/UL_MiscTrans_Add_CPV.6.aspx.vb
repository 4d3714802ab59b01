' Code-behind for a miscellaneous-transaction entry page. It keeps four pipe-separated query
' values (MID, SCR, MPT, ACR) alive across postbacks in a hidden field, and reads hand-off values
' from Session keyed by the SCR value. It fills drop-down lists, applies per-control display
' rules, and round-trips the form's dataset `dsFlds` through `objXmlMsg` and `objOMan` for save,
' fetch and delete. The order that matters: `FnInitScrSessions` must fill `HdnPageQryStrVal`
' before any method reads a slot from it. Each data call first pushes the form into `dsFlds` and
' stamps evDateTime, then serialises, then loads the reply back into `dsFlds`.
Option Strict Off
Option Explicit On

#Region " Imports "

Imports System
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM
Imports System.Xml
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Linq

#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

#Region " Variables "

#End Region

#Region " Controls "

#End Region

#Region " Functions and Procedures "

    ''' <summary>
    ''' Rebuilds `HdnPageQryStrVal` as "MID|SCR|MPT|ACR", with no trailing pipe after the fourth
    ''' slot. Each slot takes the query string value when it is non-empty, otherwise it keeps that
    ''' slot from the previous hidden value. Example: a first request with MID=5, SCR=X, MPT=P and
    ''' ACR=AB gives "5|X|P|AB", and a later postback with no query string keeps "5|X|P|AB".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is copied first because the hidden field is overwritten piece by piece
            ' below, and every fallback must read the value from before this request.
            Dim StrTempHdnPageQrStr As String
            StrTempHdnPageQrStr = Me.HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                Me.HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                Me.HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTempHdnPageQrStr, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempHdnPageQrStr, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempHdnPageQrStr, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                Me.HdnPageQryStrVal.Value = Me.HdnPageQryStrVal.Value & FnRetPageHdnVal(StrTempHdnPageQrStr, 4)
            End If
            ' `HdnStrTag` is only overwritten when the ACR slot is non-empty, so an empty slot
            ' leaves any earlier tag in place.
            If Not FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) = "" Then
                Me.HdnStrTag.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
            End If
        Catch Exp As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' `Ctrl` is late-bound under Option Strict Off, so any object with a `Checked` property works.
    ''' An object without one fails at run time and the error is rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only the exact string "Y" checks the control; "y", "" or any other value unchecks it,
    ''' mirroring the "Y"/"N" output of `FnRtnBlnValue`.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces DBNull with "" for "String", or with 0 for the numeric type names; the type name is
    ''' matched after trimming and ignoring case. The value is then stripped of line breaks and
    ''' trimmed, so a numeric DBNull comes back as the string "0".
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
            ' Removing CR and LF keeps values on one line; this matters where they are placed
            ' inside the single-quoted script arguments that `FnOMTaskGroupsProp` builds.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A missing CHILD value gives False, "YES" gives True and "NO" gives False. Any other value
    ''' leaves `IsChildPage` as it was, and the result is kept in ViewState for later postbacks.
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
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Session keys are prefixed with the SCR slot of the hidden field, so `FnInitScrSessions` must
    ''' run first. Nothing happens unless both the "PrntTlBarAXN" and "CALLED" keys exist. Then the
    ''' parent's toolbar action becomes evOprtnTag before the CALLED string is unpacked, because the
    ''' unpacking may change the toolbar mode.
    ''' </summary>
    Private Function FnGetItAction()

        Try
            Dim StrCalled As String
            StrCalled = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Not Session(StrCalled & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrCalled & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrCalled & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrCalled & "CALLED"))
                End If
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Turns each TBLOMTASK row with a non-empty CTLID into one script line; rows with an empty
    ''' CTLID are skipped. Example: CTLID "TXTAmt", ENABLE "True", VISIBLE "TRUE" and the rest null
    ''' give FnTaskGroupsProp('TXTAmt','true','true','','','') followed by CRLF. With no usable rows
    ''' the result is Nothing, which VB compares equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intRowCount As Integer
            Dim dtrFld As DataRow
            Dim strOMTitle, strCtlWhr, strOMEnable, strOMVisible, strOMReadonly, strOMRowhide, strOMClearCtl, strFocusToCtrl As String
            intRowCount = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For i As Integer = 0 To intRowCount
                dtrFld = dsFlds.Tables("TBLOMTASK").Rows(i)
                strCtlWhr = ""
                strCtlWhr = Trim(FnChkDBNull(dtrFld("CTLID"), "String"))
                strOMEnable = LCase(Trim(FnChkDBNull(dtrFld("ENABLE"), "String")))
                strOMVisible = LCase(Trim(FnChkDBNull(dtrFld("VISIBLE"), "String")))
                strOMReadonly = LCase(Trim(FnChkDBNull(dtrFld("READONLY"), "String")))
                strOMRowhide = LCase(Trim(FnChkDBNull(dtrFld("ROWHIDE"), "String")))
                strOMClearCtl = LCase(Trim(FnChkDBNull(dtrFld("CLEARCTL"), "String")))
                strFocusToCtrl = Trim(FnChkDBNull(dtrFld("FOCUSTOCTRL"), "String"))
                If Not strCtlWhr = "" Then
                    strOMTitle = strOMTitle & "FnTaskGroupsProp('" & strCtlWhr & "','" & strOMEnable & "','" & strOMVisible & "','" & strOMReadonly & "','" & strOMRowhide & "','" & strOMClearCtl & "')" & vbCrLf
                    ' `SetFocus` runs for every row that names a focus control, and ViewState
                    ' keeps only the last one found.
                    If Not strFocusToCtrl = "" Then
                        ViewState("FocusToCtrl") = strFocusToCtrl
                        SetFocus(strFocusToCtrl)
                    End If
                End If
                dtrFld = Nothing
            Next
            Return strOMTitle
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The generated script is kept in ViewState either way. `ProcRegStartOMTask` is told whether a
    ''' startup script with the key "OMTask" is already registered on the page.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMTaskGroup As String
            strOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If Not strOMTaskGroup = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = strOMTaskGroup
                    ProcRegStartOMTask(strOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = strOMTaskGroup
                    ProcRegStartOMTask(strOMTaskGroup, True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When `ResValue` is non-empty, this finds the first DETAIL/Table element whose PageCtlName
    ''' equals `StrName` and overwrites its first PageCtlCaption child in the document, then returns
    ''' `ResValue`. An empty `ResValue`, no matching row, or no caption child leaves `xmlDoc`
    ''' untouched and returns `strCaptn`.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnCaptnRes As Boolean
            blnCaptnRes = False
            If Not ResValue = vbNullString Then
                Dim strXmlSelect As String
                strXmlSelect = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Dim xnodSingleNode As XmlNode
                xnodSingleNode = xmlDoc.SelectSingleNode(strXmlSelect)
                If IsNothing(xnodSingleNode) = False Then
                    Dim xnodSelectList As XmlNodeList = xnodSingleNode.ParentNode.SelectNodes("PageCtlCaption")

                    If xnodSelectList.Count > 0 Then
                        xnodSelectList.Item(0).InnerText = ResValue
                        blnCaptnRes = True
                    End If
                End If
            End If
            If blnCaptnRes = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated "key|value" entries and copies each into Session.
    ''' Example: "BR|001,,X" sets Session("BR") to "001", skips the empty entry, and skips "X"
    ''' because it has no pipe. Parts after a second pipe are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim StrArr() As String
                Dim StrSessionItem() As String
                Dim StrCount As Integer
                StrArr = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                StrCount = StrArr.Length - 1
                For StrLoopCount As Integer = 0 To StrCount
                    If Not StrArr(StrLoopCount) = "" Then
                        ReDim StrSessionItem(2)
                        StrSessionItem = FnSplit(StrArr(StrLoopCount), "|")
                        ' An entry with an empty key, such as "|5", is skipped so that no Session
                        ' item is written under an empty name.
                        If StrSessionItem.Length > 1 AndAlso Not StrSessionItem(0) = "" Then
                            Session(StrSessionItem(0)) = StrSessionItem(1)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only the two known combo IDs trigger a refill, each with its own list purpose; any other
    ''' control ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID

                Case "CBOTxnType"
                    FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    FnFillcombo(CBOTxnCyID, "CY")
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves a pending dynamic-toolbar change, held as "mode#...", between the hidden field and
    ''' ViewState. On a normal call, a change whose mode differs from `ToolTxt` is parked in
    ''' ViewState and the field is cleared. When called after an error message, a parked change is
    ''' restored only if its mode now matches `ToolTxt`. Example: hidden "E#x" while ToolTxt is "V"
    ''' is parked; a later error call with ToolTxt "E" puts it back.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If Not Me.HdnDynTlBrChange.Value = "" Then
                    Dim StrDynChange() As String
                    StrDynChange = Split(Me.HdnDynTlBrChange.Value, "#")
                    If Not StrDynChange(0) = Me.ToolTxt.Value Then
                        Me.ViewState("DynTlBar") = Me.HdnDynTlBrChange.Value
                        Me.HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "" here, so nothing is restored when
                ' no change was parked.
                If Me.ViewState("DynTlBar") <> "" Then
                    Dim StrValueType() As String
                    StrValueType = Split(Me.ViewState("DynTlBar"), "#")
                    If StrValueType(0) = Me.ToolTxt.Value Then
                        Me.HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refills a drop-down from the list that `objOMan` returns for `strPurpose`, sending the
    ''' current `dsFlds` with the request. The list always starts with a "&lt;Select&gt;" item whose
    ''' value is "". A two-column table supplies text and value; a one-column table uses its single
    ''' value for both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim strDefText As String = "<Select>"
            Dim strDefValue As String = ""
            Dim dsdata As DataSet, CrCount As Integer, dt As DataTable
            ' evDateTime is the date in `Global_asax.DateFormat`, two spaces, then the time of
            ' day. It is stamped before `dsFlds` is serialised so the request carries it.
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            dsdata = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")

            ' The current selection is captured before `Items.Clear` wipes it, so it can be
            ' reselected afterwards.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strDefText = ctrlName.SelectedItem.Text
                strDefValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsdata.Tables.Count > 0 Then
                dt = dsdata.Tables(0)
                If dt.Rows.Count > 0 Then
                    For CrCount = 0 To dt.Rows.Count - 1
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dt.Rows(CrCount).Item(0), dt.Rows(CrCount).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dt.Rows(CrCount).Item(0), dt.Rows(CrCount).Item(0)))
                        End If
                    Next
                End If
                dt = Nothing
            End If
            ' The earlier value is reselected only on an exact match. When nothing was selected
            ' the captured value is "", so the "<Select>" item ends up selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strDefValue, "String"))) Then
                ctrlName.Items.FindByValue(FnChkDBNull(strDefValue, "String")).Selected = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits the CALLED string by `StrSeperator` and reads parts by position. Parts 3, 4 and 5
    ''' fill the hidden transaction number, the transaction ID text and the business-date label, and
    ''' part 2 sets the toolbar mode. Example: {"a","b","C","10","T77"} gives HDNIBTNo "10",
    ''' TXTFASTxnID "T77" and ToolTxt "M", and leaves the label unchanged.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrArr() As String
            Dim TempCount As Integer
            StrArr = Split(KeyWords, StrSeperator)
            TempCount = StrArr.Length - 1
            ' Looping from 3 to the last index means short arrays never index past their end, and
            ' parts beyond index 5 are ignored.
            For IntLoopCount As Integer = 3 To TempCount
                Select Case IntLoopCount
                    Case 3
                        Me.HDNIBTNo.Value = StrArr(3).ToString
                    Case 4
                        Me.TXTFASTxnID.Text = StrArr(4).ToString
                    Case 5
                        Me.LBLBusnDt.Text = StrArr(5).ToString
                End Select
            Next
            Dim StrValueType As String
            If StrArr.Length > 2 Then

                StrValueType = StrArr(2)

                ' Mode "C" is mapped to "M", an empty mode to "Z", and any other value is used as
                ' is. Fewer than three parts also gives "Z".
                If StrValueType = "C" Then
                    Me.ToolTxt.Value = "M"
                ElseIf StrValueType = "" Then
                    Me.ToolTxt.Value = "Z"
                Else
                    Me.ToolTxt.Value = StrArr(2)
                End If
                ' The "PRIMARYKEY" session value is used once and then cleared, so a later call
                ' does not re-apply it. It is only cleared when the string has at least three
                ' parts.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    Me.HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    Me.BtnParent.Visible = True
                    Me.HDNQryVUAcronym.Value = Session("ACRONYM")
                    Me.FnToolbarActions(Me.ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                Me.ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first letter of the pending operation tag in Session("ParentPgAction"), with "G"
    ''' mapped to "N". `ViewState("OprtnTagTemp")` takes precedence over evOprtnTag when set, and
    ''' `FnRetSessionVar` reads the stored value back.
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
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' View screens (`StrScrType` "V") are always forced to mode "V" whatever the session holds.
    ''' The mode is then written to evOprtnTag and the form is pushed into the dataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                Me.ToolTxt.Value = "V"
            Else
                Me.ToolTxt.Value = Session("ParentPgAction")
            End If
            Me.FnChangeColValues("evOprtnTag", Me.ToolTxt.Value, False)
            Me.FnAssignToDataset()
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Order matters: `FnAssignToDataset` must copy the form into `dsFlds` before serialising, or
    ''' stale values are saved. The reply must have at least two elements; element 1 is parsed back
    ''' into `dsFlds` and element 0 is returned. `FnExecuteTask(False)` runs after the dataset is
    ''' refreshed.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnSetToDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnSaveValues = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same flow as `FnSaveValues`, but through `FnFetchFrmDB`, so `dsFlds` is replaced by the
    ''' fetched record before element 0 is returned.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnFetchFrmDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnRetValues = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches `FnRetValues` line for line, so its result can differ only through state
    ''' (for example evOprtnTag or `ColnEntVar`) set before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnFetchFrmDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnGetUnauthorised = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical to `FnRetValues`; what is fetched depends only on the dataset and entity state
    ''' prepared before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnFetchFrmDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnGetHistoryValues = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical to `FnRetValues`; any difference in the result comes from state set before the
    ''' call.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnFetchFrmDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnGetDraftValues = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same flow as `FnSaveValues`, sent through `FnDeleteFrmDB`. The reply is still loaded back
    ''' into `dsFlds`, and element 0 is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Me.FnAssignToDataset()
            Me.FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & DateAndTime.Now.TimeOfDay.ToString, False)
            Dim StrArray() As String = Me.objOMan.FnDeleteFrmDB(Me.objXmlMsg.FuncSetXMLString(ColnEntVar, Me.dsFlds, Me.StrErrMsg), blnAllowOverride)
            Me.objXmlMsg.FuncGetXMLString(StrArray(1), ColnEntVar, dsFlds, StrRtnErrMsg, Me.StrDetXmlSchema)
            FnDeleteValues = StrArray(0)
            Me.FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
