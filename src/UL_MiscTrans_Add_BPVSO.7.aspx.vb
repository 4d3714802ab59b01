' Code-behind for one data-entry screen. It keeps screen context in a pipe-delimited hidden field
' that outlives the query string. It converts between control state and the Y/N and cleaned text
' values the entity data uses. It turns a task table into client script and refills dropdowns from
' list data. Every database round trip follows the same order: FnAssignToDataset, stamp
' evDateTime, serialize ColnEntVar and dsFlds through objXmlMsg, call objOMan, feed element 1 of
' the reply back into ColnEntVar and dsFlds, return element 0, then FnExecuteTask(False). State
' shared between calls lives in hidden fields, ViewState keys and Session keys prefixed with the
' screen key.
Imports System.Data
Imports System.Xml
Imports WELNONO.FAS.DAL
Imports WELNONO.FAS
Imports WELNONOFRW.FRW


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "                                  PAGE SCOPE VARIABLES USED                             "

#End Region

#Region "                                  PAGE CONTROLS                             "

#End Region


#Region "   FUNCTION AND SUBROUTINES CALLED ON PAGE LOAD IN WELNONO       "

#Region "                        ---------------  FNInitScrSeEssions --------------                         "

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each slot takes the query string value when
    ''' it is non-empty, otherwise the same slot (1-based) of the previous hidden value. For
    ''' example, a first request with ?MID=7&amp;SCR=AB gives "7|AB||", and a postback without a
    ''' query string keeps "7|AB||".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim strPrvQryStr As String
            ' The old value must be captured here because the next assignments overwrite the
            ' hidden field before the fallback slots are read from it.
            strPrvQryStr = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strPrvQryStr, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPrvQryStr, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPrvQryStr, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' No trailing separator follows the last slot, so the field always holds exactly
                ' four slots.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPrvQryStr, 4)
            End If
            ' HdnStrTag changes only when the ACR slot is non-empty, so an empty slot leaves any
            ' earlier tag in place.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "---------------------------------FNRTNBLNVALUE----------------------------------"

    ''' <summary>
    ''' Ctrl is late-bound, so any object exposing a Checked property works. A checked control gives
    ''' "Y"; anything else gives "N".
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

#End Region

#Region "---------------------------------FNSETBLNVALUE----------------------------------"

    ''' <summary>
    ''' Only an exact "Y" checks the control, so "y", "" or "N" all leave it unchecked.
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

#Region "----------------------------------FNCHKDBNULL-----------------------------------"

    ''' <summary>
    ''' DBNull becomes "" for the String type and 0 for the numeric type names; the type name is
    ''' matched after trimming and ignoring case. Other type names leave DBNull untouched. Line
    ''' breaks are then stripped and the result is trimmed. For example, "  ab" &amp; vbCrLf &amp;
    ''' "cd " becomes "abcd", and a null Int32 becomes "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            'Remove carriage return and linefeed characters - to submit single line string to db for manual entry through UI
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

            ' The CR-LF pair is removed first, then any lone CR or LF that remains, so no
            ' line-break character of any kind survives.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch

            Throw
        End Try
    End Function


#End Region

#Region "FNVERIFYCHILDPAGE-------------------------------------------------------------------"

    ''' <summary>
    ''' A missing CHILD parameter means not a child page. "YES" and "NO" are matched
    ''' case-sensitively, and any other value leaves IsChildPage as it was. The result is kept in
    ''' ViewState so later postbacks can read it without the query string.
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

#End Region

#Region "FNGETITACTION--------------------------------------------------------------------------------"

    Private Function FnGetItAction()
        Try
            Dim StrScrKey As String
            ' Getting the screen unique key to retrieve screen session variables
            StrScrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' Both session entries must exist. The parent toolbar action is written to evOprtnTag
            ' before the key fields are restored from the CALLED entry.
            If Not Session(StrScrKey & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScrKey & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrScrKey & "PrntTlBarAXN"), False)

                    '//Get key values from the session if they are added through .net screens
                    ProcRetKeyFldValFrmSes(Session(StrScrKey & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnOMTaskGroupsProp()"

    ''' <summary>
    ''' Builds one FnTaskGroupsProp(...) client call per TBLOMTASK row with a non-empty CTLID. The
    ''' flag columns are lower-cased, so an ENABLE of "True" is emitted as 'true'. Rows with an
    ''' empty CTLID are skipped even if they name a focus control. Each focus target overwrites the
    ''' ViewState value, so the last qualifying row decides focus. With no qualifying rows the
    ''' string stays Nothing, which VB compares equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim strScript As String
            Dim tmpDR As DataRow
            Dim i As Integer
            Dim CtlID As String
            Dim Enable As String
            Dim [ReadOnly] As String
            Dim Visible As String
            Dim RowHide As String
            Dim ClearCtl As String
            Dim FocusToCtrl As String

            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                tmpDR = dsFlds.Tables("TBLOMTASK").Rows(i)
                CtlID = ""
                CtlID = Trim(FnChkDBNull(tmpDR.Item("CTLID"), "String"))
                Enable = LCase(Trim(FnChkDBNull(tmpDR.Item("ENABLE"), "String")))
                Visible = LCase(Trim(FnChkDBNull(tmpDR.Item("VISIBLE"), "String")))
                [ReadOnly] = LCase(Trim(FnChkDBNull(tmpDR.Item("READONLY"), "String")))
                RowHide = LCase(Trim(FnChkDBNull(tmpDR.Item("ROWHIDE"), "String")))
                ClearCtl = LCase(Trim(FnChkDBNull(tmpDR.Item("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(tmpDR.Item("FOCUSTOCTRL"), "String"))
                If CtlID <> "" Then
                    ' Each call ends with a line break, so the registered script runs the calls in
                    ' row order.
                    strScript = strScript & "FnTaskGroupsProp('" & CtlID & "','" & Enable & "','" & Visible & "','" & [ReadOnly] & "','" & RowHide & "','" & ClearCtl & "')" & vbCrLf
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                tmpDR = Nothing
            Next
            Return strScript
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "----------------------------------FnGetOMTaskGroup-----------------------------------------"
    ''' <summary>
    ''' The script is stored in ViewState whether or not it is registered yet. The second argument
    ''' to ProcRegStartOMTask is True only when a startup script keyed "OMTask" already exists.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim strOMScript As String
            strOMScript = FnOMTaskGroupsProp(dsFlds)

            If strOMScript <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = strOMScript
                    ProcRegStartOMTask(strOMScript, False)
                Else
                    ViewState("OMTaskGroup") = strOMScript
                    ProcRegStartOMTask(strOMScript, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNASGNCAPTN"

    ''' <summary>
    ''' Looks for the DETAIL/Table row whose PageCtlName equals StrName and overwrites the first
    ''' PageCtlCaption under it in the caller's document. ResValue is returned only when that write
    ''' happened; otherwise strCaptn is returned. For example, if no row matches "LBLX", strCaptn
    ''' comes back even when ResValue was given.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim IsResValue As Boolean
            Dim xmlNodelst As XmlNodeList
            Dim xmlNode As XmlNode
            Dim StrFullPath As String
            IsResValue = False

            ' VB treats "" as equal to Nothing in a string comparison, so an empty ResValue skips
            ' the lookup entirely.
            If ResValue <> Nothing Then

                StrFullPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrFullPath)
                If Not IsNothing(xmlNode) Then
                    xmlNodelst = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodelst.Count > 0 Then
                        xmlNodelst.Item(0).InnerText = ResValue
                        IsResValue = True
                    End If
                End If
            End If
            If IsResValue = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNASGNSESSVALFRMOM-------------------------------"

    ''' <summary>
    ''' Reads evOMSessionValue in the form "name|value,name|value" and writes each pair into
    ''' Session. For example, "A|1,B|2" sets Session("A")="1" and Session("B")="2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim strColsValues() As String
            Dim i As Integer
            Dim upperbound As Integer
            If FnRtnColValue("evOMSessionValue") <> "" Then
                strColsValues = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                upperbound = strColsValues.Length - 1
                For i = 0 To upperbound
                    If strColsValues(i) <> "" Then
                        Dim strSesVar(2) As String
                        strSesVar = FnSplit(strColsValues(i), "|")
                        ' Entries without a "|" or with an empty name are skipped. Any parts after
                        ' the second "|" are ignored.
                        If strSesVar.Length > 1 AndAlso strSesVar(0) <> "" Then
                            Session(strSesVar(0)) = strSesVar(1)
                        End If
                    End If
                Next i
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNSPLIT-------------------------------------------------------"

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try

            ' VB Split returns a one-element array holding "" for empty input, so callers get an
            ' array, never Nothing, in that case.
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNCTLSPECTASKS-----------------------------------------------------"

    ''' <summary>
    ''' Only these two control IDs trigger work. Each refills its dropdown with the list purpose
    ''' code shown, and any other ID does nothing.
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

#End Region

#Region "FNRECMODIFYSTATUS -------------------------------"

    ''' <summary>
    ''' HdnDynTlBrChange holds "mode#..." and its first segment is compared with ToolTxt. On a
    ''' normal call, a pending change for a different mode is moved into ViewState and the hidden
    ''' field is cleared. On an error-message call, the stashed value is put back once the mode
    ''' matches again. For example, hidden "E#x" with ToolTxt "V" is stashed, and a later error call
    ''' with ToolTxt "E" restores it.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrTmp() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrTmp = Split(HdnDynTlBrChange.Value, "#")
                    If StrTmp(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    StrTmp = Split(ViewState("DynTlBar"), "#")
                    If StrTmp(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "-------------------        FNFILLCOMBO----------------"
    ''' <summary>
    ''' Remembers the current selection, clears the list, adds a "&lt;Select&gt;" item with an empty
    ''' value, then adds rows from the first returned table. With two or more columns, column 0 is
    ''' the text and column 1 the value; a single column supplies both. The earlier value is
    ''' reselected if it is still present.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As Web.UI.WebControls.DropDownList, ByVal strPurpose As String)
        Try
            Dim dsCombo As Data.DataSet
            Dim i As Integer
            Dim dtselobj As DataTable
            Dim Strvalue As String
            Dim StrvlValue As String
            StrvlValue = "<Select>"
            Strvalue = ""
            ' evDateTime is stamped before the list request, as in the save and fetch round trips
            ' below.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrvlValue = ctrlName.SelectedItem.Text
                Strvalue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New Web.UI.WebControls.ListItem("<Select>", ""))
            If dsCombo.Tables.Count > 0 Then
                dtselobj = dsCombo.Tables(0)
                If dtselobj.Rows.Count > 0 Then
                    For i = 0 To dtselobj.Rows.Count - 1
                        If dtselobj.Columns.Count > 1 Then
                            ctrlName.Items.Add(New Web.UI.WebControls.ListItem(dtselobj.Rows(i)(0), dtselobj.Rows(i)(1)))
                        Else
                            ctrlName.Items.Add(New Web.UI.WebControls.ListItem(dtselobj.Rows(i)(0), dtselobj.Rows(i)(0)))
                        End If
                    Next i
                End If
                dtselobj = Nothing
            End If
            ' The value is cleaned the same way as database text. An earlier empty value matches
            ' the "<Select>" item, which is then selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(Strvalue, "String"))) Then
                ctrlName.Items.FindByValue(FnChkDBNull(Strvalue, "String")).Selected = True
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "PROCRETKEYFLDVALFRMSES()"

    ''' <summary>
    ''' Splits KeyWords on StrSeperator. Positions 3 to 5 fill the IBT hidden field, transaction ID
    ''' and business date; later positions are ignored, and positions 0 and 1 are not read here. The
    ''' loop starts at 3, so an array shorter than four parts simply skips it.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Dim strKeywds() As String
        Dim i As Integer

        Try
            strKeywds = Split(KeyWords, StrSeperator)
            For i = 3 To strKeywds.Length - 1
                Select Case i
                    Case 3
                        HDNIBTNo.Value = strKeywds(3).ToString
                    Case 4
                        TXTFASTxnID.Text = strKeywds(4).ToString
                    Case 5
                        LBLBusnDt.Text = strKeywds(5).ToString
                End Select

            Next

            If strKeywds.Length > 2 Then
                ' The mode in position 2 maps "C" to "M" and an empty mode to "Z"; any other mode
                ' is used as is. Fewer than three parts also gives "Z".
                Select Case strKeywds(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = strKeywds(2)
                End Select
                ' The parent key is consumed once. It is cleared afterwards whenever at least
                ' three parts were present, so a later call will not reopen the parent link.
                If Session("PRIMARYKEY") IsNot Nothing Then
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

#End Region

#Region "---------------------------------FN ASSIGN TO SESSION VARIABLE --------------------------------"
    ''' <summary>
    ''' Takes the first character of OprtnTagTemp, or of evOprtnTag when the temp value is empty,
    ''' and stores it as the parent page action, with "G" mapped to "N". For example, "GX" gives "N"
    ''' and "EDIT" gives "E".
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
#End Region

#Region " FN RET SESSION VAR"

    ''' <summary>
    ''' Reverses FnAsgnSessionVar: screen type "V" forces view mode, otherwise the stored parent
    ''' action is used. The mode is then pushed into evOprtnTag and the dataset.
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

#Region "FNSAVEVALUES-------------------"

    ''' <summary>
    ''' Control values are copied into the dataset first so the serialized XML holds the screen's
    ''' current state. The reply array needs at least two elements: element 1 refreshes ColnEntVar
    ''' and dsFlds, and element 0 is the return value. FnExecuteTask runs last so it sees the
    ''' refreshed data.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strSave() As String
            strSave = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'After retrieving from the DB set the attributes in the session XML (pass the XML string from the DB to update
            'the XML attribute in the session XML with the changes in the DB). 
            objXmlMsg.FuncGetXMLString(strSave(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strSave(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNRTDATA-----------------------------------------------"
    ''' <summary>
    ''' Same round trip as FnSaveValues, but through FnFetchFrmDB, so the dataset is refreshed with
    ''' the fetched record before FnExecuteTask runs.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strVal() As String
            strVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FNGETUNAUTHORISED------------------------------"
    ''' <summary>
    ''' Body is the same as FnRetValues, including the FnFetchFrmDB call with the same arguments.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strVal() As String
            strVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FNGETHISTORYVALUES-----------------------------------"

    ''' <summary>
    ''' Body is the same as FnRetValues, including the FnFetchFrmDB call with the same arguments.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strVal() As String
            strVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FNSETDRAFTVALUES-----------------------------------------"
    ''' <summary>
    ''' Body is the same as FnRetValues, including the FnFetchFrmDB call with the same arguments.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strVal() As String
            strVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FNDELETEVALUES------------------------------------"

    ''' <summary>
    ''' Same round trip through FnDeleteFrmDB. Element 1 of the reply is still fed back into
    ''' ColnEntVar and dsFlds before FnExecuteTask runs.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strVal() As String
            strVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class

End Namespace
