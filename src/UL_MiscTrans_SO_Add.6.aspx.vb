' Helpers for a transaction page. They rebuild a pipe-separated hidden value from the query
' string, convert between check states and "Y"/"N", clean database values, and turn TBLOMTASK rows
' into client script registered at startup. A separator-delimited key string fills hidden fields
' and sets the toolbar action in ToolTxt. Every data operation (save, the four fetch variants,
' delete) runs the same sequence: copy control values into dsFlds, stamp evDateTime, serialise to
' XML for objOMan, parse the reply back into dsFlds, then run FnExecuteTask(False). Session and
' ViewState carry the parent action, the pending toolbar change and the focus target between
' requests.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONO.FAS.OM
Imports TTtext.FRW


Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page


#Region "Form Level Declarations"

#End Region

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as four pipe-separated parts in the order MID, SCR, MPT, ACR. Each
    ''' part takes its query-string value when one is present. Otherwise it takes what
    ''' FnRetPageHdnVal returns for that position of the previous hidden value.
    ''' </summary>
    Private Function FnInitScrSessions() 'HdnPageQryStrVal
        Try
            Dim StrHdnVal As String
            StrHdnVal = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrHdnVal, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, 3) & "|"
            End If
            ' No pipe follows the last part, so the value has four parts and three separators.
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrHdnVal, 4)
            End If
            ' This reads the newly built value, so HdnStrTag follows the ACR query value when one
            ' is given and the carried-over part otherwise. An empty result leaves HdnStrTag
            ' unchanged.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Late-bound, so any object with a Checked property works. It returns "Y" when checked and "N"
    ''' otherwise. An object without Checked raises at run time, and the error is rethrown.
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
    ''' Inverse of FnRtnBlnValue. Only the exact string "Y" checks the control; "y", "" or any other
    ''' value unchecks it.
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
    ''' Replaces DBNull with "" for "String" or with 0 for the four numeric type names, which are
    ''' matched case-insensitively after trimming. It then strips line breaks and trims. The result
    ''' passes through Replace, so a number comes back as text: DBNull with "Int32" returns "0".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then strValue = 0
            End Select

            ' CRLF is removed first, then any lone CR or LF, so every kind of line break
            ' disappears; "A" CRLF "B" becomes "AB".
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")

            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A missing CHILD value means parent, "YES" means child and "NO" means parent. Any other value
    ''' leaves IsChildPage as it already was. The result is stored in ViewState so it persists
    ''' across postbacks.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False 'InputParam na account code treat as parent only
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
    ''' Uses position 2 of HdnPageQryStrVal as a prefix for Session keys. It acts only when both
    ''' prefix+"PrntTlBarAXN" and prefix+"CALLED" exist. In that case it copies the parent toolbar
    ''' action into evOprtnTag and parses the CALLED string through ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetItAction() 'Function should call in NewPage state
        Try
            Dim Child_PgPk As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Child_PgPk + "PrntTlBarAXN") Is Nothing = False Then 'Parent screen Toolbar Action
                If Session(Child_PgPk + "CALLED") Is Nothing = False Then
                    FnChangeColValues("evOprtnTag", Session(Child_PgPk + "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(Child_PgPk + "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one line of client script per TBLOMTASK row whose CTLID is non-empty; the flag values
    ''' are lower-cased. For example, CTLID=TXTAmt, ENABLE=N, VISIBLE=Y and the other flags empty
    ''' gives FnTaskGroupsProp('TXTAmt','n','y','','','') followed by CRLF. Rows with an empty CTLID
    ''' are skipped entirely, including their FOCUSTOCTRL value.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrMain As String
            Dim lintRow As Integer
            Dim dr As DataRow
            Dim strCtlID As String, strAccessVal As String, strVisibleVal As String
            Dim strReadOnlyVal As String, strRowHideVal As String, strClearVal As String, strFoucusVal As String

            ' An empty table makes nBound -1, so the loop never runs and the function returns
            ' Nothing. The caller's <> "" test treats Nothing as empty.
            Dim nBound As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For lintRow = 0 To nBound
                dr = dsFlds.Tables("TBLOMTASK").Rows(lintRow)
                strCtlID = ""
                strCtlID = Trim(FnChkDBNull(dr.Item("CTLID"), "String"))
                strAccessVal = LCase(Trim(FnChkDBNull(dr.Item("ENABLE"), "String")))
                strVisibleVal = LCase(Trim(FnChkDBNull(dr.Item("VISIBLE"), "String")))
                strReadOnlyVal = LCase(Trim(FnChkDBNull(dr.Item("READONLY"), "String")))
                strRowHideVal = LCase(Trim(FnChkDBNull(dr.Item("ROWHIDE"), "String")))
                strClearVal = LCase(Trim(FnChkDBNull(dr.Item("CLEARCTL"), "String")))
                strFoucusVal = Trim(FnChkDBNull(dr.Item("FOCUSTOCTRL"), "String"))

                If strCtlID <> "" Then
                    StrMain = StrMain & "FnTaskGroupsProp('" & strCtlID & "','" & strAccessVal & "','" & strVisibleVal & "','" & strReadOnlyVal & "','" & strRowHideVal & "','" & strClearVal & "')" & vbCrLf
                    ' When several rows name a focus control, each one overwrites ViewState and
                    ' calls SetFocus again, so the last row in table order wins.
                    If strFoucusVal <> "" Then 'for set the focus ctrl at last
                        ViewState("FocusToCtrl") = strFoucusVal
                        SetFocus(strFoucusVal)
                    End If
                End If
                dr = Nothing
            Next
            Return StrMain
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Stores any non-empty script in ViewState("OMTaskGroup") and hands it to ProcRegStartOMTask.
    ''' The second argument is True only when a startup script keyed "OMTask" is already registered.
    ''' An empty script leaves ViewState and registration untouched.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim FnTaskGroupsProp As String
            FnTaskGroupsProp = FnOMTaskGroupsProp(dsFlds)
            If FnTaskGroupsProp <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = FnTaskGroupsProp
                    ProcRegStartOMTask(FnTaskGroupsProp, False)
                Else
                    ViewState("OMTaskGroup") = FnTaskGroupsProp
                    ProcRegStartOMTask(FnTaskGroupsProp, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption with ResValue, changing the passed document in place. It returns ResValue
    ''' only if a caption was written. Otherwise it returns strCaptn: no matching row, no caption
    ''' node, or an empty or Nothing ResValue (both compare equal to CStr(Nothing)).
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim FlagSetCaptn As Boolean
            Dim xmlCaptnNodeList As System.Xml.XmlNodeList
            Dim xmlCompNode As System.Xml.XmlNode
            Dim strPath As String
            FlagSetCaptn = False
            If ResValue <> CStr(Nothing) Then
                strPath = "DETAIL" & "/Table[PageCtlName='" & StrName + "']/PageCtlName"
                xmlCompNode = xmlDoc.SelectSingleNode(strPath)
                If Not IsNothing(xmlCompNode) Then
                    xmlCaptnNodeList = xmlCompNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCaptnNodeList.Count > 0 Then
                        xmlCaptnNodeList.Item(0).InnerText = ResValue
                        FlagSetCaptn = True
                    End If
                End If
            End If

            If FlagSetCaptn = True Then
                Return ResValue
            End If
            Return strCaptn
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated key|value pairs and writes each pair into Session;
    ''' "A|1,B|2" sets Session("A")="1" and Session("B")="2". Empty entries, entries without a pipe
    ''' and entries with an empty key are skipped. Text after a second pipe is ignored, and a
    ''' repeated key keeps its last value.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim RslSessVal() As String
            Dim lintRow As Integer, lintNoOfRec As Integer, StrIndSessVal() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                RslSessVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                lintNoOfRec = RslSessVal.Length - 1
                For lintRow = 0 To lintNoOfRec
                    If RslSessVal(lintRow) <> "" Then
                        ReDim StrIndSessVal(2)
                        StrIndSessVal = FnSplit(RslSessVal(lintRow), "|")
                        If StrIndSessVal.Length > 1 AndAlso StrIndSessVal(0) <> "" Then
                            Session(StrIndSessVal(0)) = StrIndSessVal(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Wraps Visual Basic Split. An empty input yields a one-element array holding "", which
    ''' callers filter out with their own empty checks.
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Refills a drop-down from list data for a purpose code: CBOTxnType uses "TXNTYP" and
    ''' CBOTxnCyID uses "CY". Any other ID does nothing.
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
    ''' Normally, a pending HdnDynTlBrChange of the form action#... is ignored when its action
    ''' equals the current ToolTxt, which guards against a double click. Otherwise it is moved to
    ''' ViewState("DynTlBar") and the field is cleared. After an error message (IsFrmErrMsg True),
    ''' the saved value is put back into the field if its action still matches ToolTxt, and
    ''' ViewState is cleared.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrActionCd() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrActionCd = Split(HdnDynTlBrChange.Value, "#")
                    If StrActionCd(0) = ToolTxt.Value Then Exit Function 'Handling Double Click on Toolbar
                    ViewState("DynTlBar") = HdnDynTlBrChange.Value
                    HdnDynTlBrChange.Value = ""
                End If
            Else
                Dim ActionCd() As String
                If ViewState("DynTlBar") <> "" Then
                    ActionCd = Split(ViewState("DynTlBar"), "#")
                    If ActionCd(0) = ToolTxt.Value Then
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
    ''' Reloads a DropDownList from objOMan.FnRtnListItem while keeping the user's selection. The
    ''' request XML is built from dsFlds after evDateTime is stamped. The list starts with
    ''' "&lt;Select&gt;", valued "". With two or more columns, column 0 is the text and column 1 the
    ''' value; a single column serves as both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim oDs As DataSet, dtTab As DataTable
            Dim lngRow As Int32, lngNoOfRec As Int32
            Dim strCtlDispValue As String, strCtlCode As String
            strCtlDispValue = "<Select>"
            strCtlCode = ""
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            oDs = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            ' The selection must be captured before Items.Clear discards it.
            If Not IsNothing(ctrlName.SelectedItem) Then 'Stores the ddl selected value in  a variable
                strCtlDispValue = ctrlName.SelectedItem.Text
                strCtlCode = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            ' An empty result table leaves only the "<Select>" entry.
            If oDs.Tables.Count > 0 Then
                dtTab = oDs.Tables(0)
                If dtTab.Rows.Count > 0 Then
                    lngNoOfRec = dtTab.Rows.Count - 1
                    For lngRow = 0 To lngNoOfRec
                        If dtTab.Columns.Count > 1 Then 'If the dataset contains more than one column
                            ctrlName.Items.Add(New ListItem(dtTab.Rows(lngRow)(0), dtTab.Rows(lngRow)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dtTab.Rows(lngRow)(0), dtTab.Rows(lngRow)(0)))
                        End If
                    Next
                End If
                dtTab = Nothing
            End If

            'Assigns the ddl selected value to the ddl after filling up all the values
            Dim itmSel As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strCtlCode, "String"))
            ' Reselects the earlier value if it is still in the new list. When nothing was
            ' selected before, the code "" matches "<Select>". If the old value is gone, no item
            ' is marked and the list shows its first item.
            If Not IsNothing(itmSel) Then itmSel.Selected = True
        Catch
            Throw
        End Try
    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'This procedure parses the values for the querystring KeyTag
    'Stores values in separate variables
    'Calls a proc to fill the Fields
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' Splits KeyWords on StrSeperator. Parts 3, 4 and 5 fill HDNIBTNo, TXTFASTxnID and
        ' LBLBusnDt, and later parts are ignored. Part 2 sets the action: "C" becomes "M", empty
        ' becomes "Z" and anything else is used as is. With fewer than three parts the action is
        ' "Z".
        Try
            Dim arrKeyVal() As String
            arrKeyVal = Split(KeyWords, StrSeperator)
            Dim i, arlen As Integer
            arlen = arrKeyVal.Length - 1
            ' Looping from 3 to the last index keeps short strings from indexing past the end.
            ' With five parts (0 to 4), only cases 3 and 4 run.
            For i = 3 To arlen
                Select Case i
                    Case 3
                        HDNIBTNo.Value = arrKeyVal(3).ToString
                    Case 4
                        TXTFASTxnID.Text = arrKeyVal(4).ToString
                    Case 5
                        LBLBusnDt.Text = arrKeyVal(5).ToString

                End Select
            Next

            If arrKeyVal.Length > 2 Then

                Select Case arrKeyVal(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = arrKeyVal(2)
                End Select

                ' A pending Session("PRIMARYKEY") fills the parent key and acronym fields, shows
                ' BtnParent and replays the toolbar action. The key is then cleared whenever an
                ' action was parsed, so it affects a single load.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = CStr(Session("PRIMARYKEY"))
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = CStr(Session("ACRONYM"))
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
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'Checks the page Tag Variable
    'if tag is Z & OprtnTagTemp is Nothing then replace with "C" operation was preformed
    'else with "N"
    'For Child Pages Pass Master Page Action
    'Else this Page Action
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function FnAsgnSessionVar()
        ' Publishes the first letter of the current action as Session("ParentPgAction"), with "G"
        ' published as "N". A non-empty ViewState("OprtnTagTemp") takes priority over evOprtnTag.
        ' For example, OprtnTagTemp "MX" gives "M"; an empty OprtnTagTemp with evOprtnTag "G1"
        ' gives "N".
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
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    'If Query View called then Tag changed to "V"
    'else Get tag from the session variable
    '''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function FnRetSessionVar()
        ' Counterpart of FnAsgnSessionVar: a query-view screen (StrScrType "V") forces "V", and
        ' otherwise the action comes from Session("ParentPgAction"). The action is written to
        ' evOprtnTag and then FnAssignToDataset runs.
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
    ''' Order matters. FnAssignToDataset runs before the XML is built so the request carries the
    ''' current control values. The reply is parsed into dsFlds before FnExecuteTask(False), so
    ''' those tasks see the returned data. The function returns part 0 of the FnSetToDB result,
    ''' while part 1 is the reply XML, parsed with StrDetXmlSchema.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            ' The declared array is replaced by the one FnSetToDB returns, and only indices 0 and
            ' 1 are read.
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB, so the returned value and the
    ''' refreshed dsFlds come from a read.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same steps as FnRetValues; any difference in what comes back depends on the state of
    ''' ColnEntVar and dsFlds at call time.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same fetch sequence, returning part 0 of the FnFetchFrmDB result.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same fetch sequence as the history and unauthorised reads, with dsFlds replaced by the
    ''' reply.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Deletes through FnDeleteFrmDB. dsFlds is overwritten with the reply before FnExecuteTask
    ''' runs, so field values afterwards reflect that reply rather than what was on screen.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim ArrCls(1) As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ArrCls = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrCls(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = ArrCls(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
