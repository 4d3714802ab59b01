' Code-behind for a transaction entry page that carries page settings across postbacks, shapes its
' controls from server rules, fills its dropdowns and sends its field values to objOMan to save,
' fetch or delete. FnInitScrSessions rebuilds HdnPageQryStrVal as four pipe-separated fields.
' FnGetItAction later reads the screen acronym from field 2 of that value, so FnInitScrSessions
' must run first. Each data call first runs FnAssignToDataset and stamps evDateTime, then
' serializes ColnEntVar and dsFlds to XML. The reply is parsed back into the same objects.
' ViewState, Session keys prefixed with the screen acronym, and hidden fields such as ToolTxt
' carry the current toolbar action between the steps.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls.HtmlInputControl
Imports System.Web.UI.WebControls
Imports System.Web.UI.Control
Imports System.Web.UI.HtmlControls

Imports System.Web.Services
Imports System.Web.Script
Imports System.Web.Script.Services
Imports System.Xml
Imports System.Configuration.ConfigurationManager
Imports System.Web.HttpContext
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDatamanager
Imports WELNONOFRW.FRW.TTSession
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTException
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports WELNONOFRW.FRW.TTDateNet.Date
Imports System.Web.Security
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.DAL
Imports TTSelector
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

#Region "Declaration Part"

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Each of the four fields comes from the query string when present and non-empty, else from
    ''' the same position of the previous hidden value. For example, with only MID=10 in the URL,
    ''' field 1 becomes 10 and fields 2 to 4 are carried over unchanged. A missing parameter
    ''' compares equal to "" in VB, so it also falls back.
    ''' </summary>
    Private Function FnInitScrSessions() ' Any Session Inits used on Page
        Try
            ' Load the Page Level Variables from HiddenFields.
            Dim StrHDNVal As String = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrHDNVal, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHDNVal, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHDNVal, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                ' The fourth field gets no trailing separator, so the value always has exactly
                ' four fields.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrHDNVal, 4)
            End If

            ' HdnStrTag is only overwritten when field 4 is non-empty, so an empty ACR keeps
            ' whatever tag it held before.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works. An object without one
    ''' throws, and the Catch rethrows the error.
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
    ''' Only an exact "Y" checks the control; "y", "", or any other value clears it.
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
    ''' Turns a DBNull into "" for String or 0 for the numeric type names, then strips CR and LF
    ''' characters and trims. For example, "ab" &amp; vbCrLf &amp; "cd " becomes "abcd", and a
    ''' DBNull Int32 returns "0". The type name is trimmed and upper-cased, so "string" and " String
    ''' " both match.
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(CType(StrType, String)))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then strValue = 0
            End Select
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(CType(strValue, String))
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A CHILD value other than YES or NO leaves IsChildPage as it was. That value is still written
    ''' to ViewState.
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

    Private Function FnGetItAction()
        Try
            Dim strActKey As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) ' Getting the Screen Acronym from the Hidden Page Values.
            ' BEGIN - The Page is being posted from Toolbar 'ToolBar' Events. Therefore carry out the requisite steps.
            If Not Session(strActKey & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strActKey & "CALLED") Is Nothing Then
                    Call FnChangeColValues("evOprtnTag", Session(strActKey & "PrntTlBarAXN"), False)
                    Call ProcRetKeyFldValFrmSes(CStr(Session(strActKey & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one client-script call per TBLOMTASK row, joined by CRLF. For example, a row with
    ''' CTLID TXTA, ENABLE Y, VISIBLE N and the rest empty yields
    ''' FnTaskGroupsProp('TXTA','y','n','','',''). Rows with an empty CTLID add nothing and their
    ''' focus target is ignored. With no usable rows the function returns Nothing, which the caller
    ''' treats as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim jCnt As Integer
            Dim StrRet As String
            Const StrFnName As String = "FnTaskGroupsProp"
            For jCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim OMRow As DataRow = dsFlds.Tables("TBLOMTASK").Rows(jCnt)
                Dim strcltID As String = ""
                ' Populating the Dataset with Information from the Field Specifications with the Screen fields.
                strcltID = Trim(CType(FnChkDBNull(OMRow("CTLID"), "String"), String))
                ' The flag columns are lower-cased. FOCUSTOCTRL is only trimmed because it names a
                ' control.
                Dim strEnable As String = LCase(Trim(CType(FnChkDBNull(OMRow("ENABLE"), "String"), String)))
                Dim strVsble As String = LCase(Trim(CType(FnChkDBNull(OMRow("VISIBLE"), "String"), String)))
                Dim strReadOnly As String = LCase(Trim(CType(FnChkDBNull(OMRow("READONLY"), "String"), String)))
                Dim StrRowHide As String = LCase(Trim(CType(FnChkDBNull(OMRow("ROWHIDE"), "String"), String)))
                Dim StrClearCtrl As String = LCase(Trim(CType(FnChkDBNull(OMRow("CLEARCTL"), "String"), String)))
                Dim StrFocsToCtrl As String = Trim(CType(FnChkDBNull(OMRow("FOCUSTOCTRL"), "String"), String))
                If strcltID <> "" Then
                    StrRet = StrRet & StrFnName & "('" & strcltID & "','" & strEnable & "','" & strVsble & "','" & strReadOnly & "','" & StrRowHide & "','" & StrClearCtrl & "')" & vbCrLf
                    If StrFocsToCtrl <> "" Then
                        ' When several rows name a focus target, the last one wins, both in
                        ' ViewState and in SetFocus.
                        ViewState("FocusToCtrl") = StrFocsToCtrl
                        SetFocus(StrFocsToCtrl)
                    End If
                End If
                OMRow = Nothing
            Next
            Return StrRet
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrGrpScrpt As String = FnOMTaskGroupsProp(dsFlds)
            ' Both branches store the script and register it. They differ only in the flag passed
            ' to ProcRegStartOMTask, which is True when an "OMTask" startup script is already
            ' registered. An empty script leaves ViewState("OMTaskGroup") untouched.
            If StrGrpScrpt <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrGrpScrpt
                    Call ProcRegStartOMTask(StrGrpScrpt, False)
                Else
                    ViewState("OMTaskGroup") = StrGrpScrpt
                    Call ProcRegStartOMTask(StrGrpScrpt, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites its first
    ''' PageCtlCaption in place. The path is relative to the document, so DETAIL must be the root
    ''' element. It returns ResValue only when a caption was actually replaced and otherwise returns
    ''' strCaptn unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim xNodeList As XmlNodeList
        Dim StrReadCaptn As String
        Dim xmlDet As XmlNode = Nothing
        Try
            Dim BlnRes As Boolean = False

            ' In VB an empty string equals Nothing, so an empty ResValue also skips the update.
            If ResValue <> CType(Nothing, String) Then
                StrReadCaptn = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlDet = xmlDoc.SelectSingleNode(StrReadCaptn)
                If Not IsNothing(xmlDet) Then
                    xNodeList = xmlDet.ParentNode.SelectNodes("PageCtlCaption")
                    If xNodeList.Count > 0 Then
                        xNodeList.Item(0).InnerText = ResValue
                        BlnRes = True
                    End If
                End If
            End If
            If BlnRes Then
                Return ResValue
            End If
            Return strCaptn
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue holds comma-separated name|value pairs. For example, "A|1,B|2" sets
    ''' Session("A")="1" and Session("B")="2". Empty pairs, pairs without a "|", and pairs with an
    ''' empty name are skipped. Anything after a second "|" is ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then ' Getting the Session Values from OM.
                Dim strSessPairs() As String = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim iCntr As Integer
                For iCntr = 0 To strSessPairs.Length - 1
                    If strSessPairs(iCntr) <> "" Then
                        Dim strSessions(2) As String
                        ' The split result replaces the three-element array declared above, so its
                        ' length depends only on the pair text.
                        strSessions = FnSplit(strSessPairs(iCntr), "|")
                        If strSessions.Length > 1 AndAlso strSessions(0) <> "" Then
                            Session(strSessions(0)) = strSessions(1)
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

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        ' To Fill the Corresponding Controls with there Ids by Passing the Parameters.
        Try
            ' Maps each dropdown to the list code it is filled from. Any other control ID does
            ' nothing.
            Select Case CtlID
                Case "CBOTxnType"
                    Call FnFillcombo(Me.CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    Call FnFillcombo(Me.CBOTxnCyID, "CY")
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Parks and restores a pending toolbar change whose first "#" part is an action code. On a
    ''' normal post, a value whose action differs from ToolTxt moves into ViewState and the hidden
    ''' field is cleared. When called from the error-message path, a parked value whose action
    ''' matches ToolTxt is copied back and the ViewState entry cleared. A missing ViewState entry
    ''' compares equal to "" and is skipped.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim HDNSplit() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    HDNSplit = Split(HdnDynTlBrChange.Value, "#")
                    If HDNSplit(0) <> ToolTxt.Value Then ' DM event passed through the HDN not on the Form Action
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value ' The HDN value is stored on the ViewState for the DM status bar changes
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    HDNSplit = Split(CType(ViewState("DynTlBar"), String), "#")
                    If HDNSplit(0) = ToolTxt.Value Then ' DM event of the ErrorMessage button click
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    'It fills combo with key from dataset dsComboItems with the code given in key and
    'with text as item in the ctrlName's selectedtext.
    'This is used to fill combo with the code sent in key
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)

        Try
            Dim dsComboItems As DataSet
            Dim dtComboItems As DataTable
            Dim DefaultText As String = "<Select>"
            Dim DefaultValue As String = ""
            Dim i As Integer
            Dim rowCount As Integer

            ' evDateTime is stamped before the request so the XML sent to FnRtnListItem carries
            ' the current time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            dsComboItems = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")


            ' The current selection is captured before Items.Clear so it can be selected again
            ' below.
            If Not IsNothing(ctrlName.SelectedItem) Then
                DefaultText = ctrlName.SelectedItem.Text
                DefaultValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' The "<Select>" placeholder with an empty value is always the first item, even when
            ' the list comes back empty.
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If dsComboItems.Tables.Count > 0 Then
                dtComboItems = dsComboItems.Tables(0)
                If dtComboItems.Rows.Count > 0 Then
                    rowCount = dtComboItems.Rows.Count - 1

                    For i = 0 To rowCount
                        ' With two or more columns, column 0 is the text and column 1 the value.
                        ' With a single column the same text serves as both.
                        If dtComboItems.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(CType(dtComboItems.Rows(i)(0), String), CType(dtComboItems.Rows(i)(1), String)))
                        Else
                            ctrlName.Items.Add(New ListItem(CType(dtComboItems.Rows(i)(0), String), CType(dtComboItems.Rows(i)(0), String)))
                        End If
                    Next
                End If
                dtComboItems = Nothing
            End If

            ' The earlier value is selected again where it is still in the reloaded list. An empty
            ' value always matches the "<Select>" item added above.
            Dim selItem As ListItem = ctrlName.Items.FindByValue(CType(FnChkDBNull(DefaultValue, "String"), String))
            If Not IsNothing(selItem) Then selItem.Selected = True

        Catch
            Throw
        End Try

    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Splits the session key string by StrSeperator. Positions 3, 4 and 5 fill HDNIBTNo,
    ''' TXTFASTxnID and LBLBusnDt; the loop only visits positions that exist, and later ones are
    ''' ignored. For example, parts x, y, C, 77, T1, D set HDNIBTNo to 77, TXTFASTxnID to T1,
    ''' LBLBusnDt to D and ToolTxt to "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim SessionKeyFlds() As String = Split(KeyWords, StrSeperator)
            Dim Counter As Integer
            For Counter = 3 To SessionKeyFlds.Length - 1
                Select Case Counter
                    Case 3
                        Me.HDNIBTNo.Value = SessionKeyFlds(3).ToString()
                    Case 4
                        Me.TXTFASTxnID.Text = SessionKeyFlds(4).ToString()
                    Case 5
                        LBLBusnDt.Text = SessionKeyFlds(5).ToString()

                End Select
            Next
            ' Position 2 is the action code. "C" maps to "M", an empty code or a string with fewer
            ' than three parts maps to "Z", and any other code is used as is.
            If SessionKeyFlds.Length > 2 Then
                Dim strKey As String = SessionKeyFlds(2)
                Select Case strKey
                    Case "C"
                        Me.ToolTxt.Value = "M"
                    Case ""
                        Me.ToolTxt.Value = "Z"
                    Case Else
                        Me.ToolTxt.Value = SessionKeyFlds(2)
                End Select
                If Session("PRIMARYKEY") IsNot Nothing Then
                    Me.HDN_HDU_PK_ID.Value = CType(Session("PRIMARYKEY"), String)
                    Me.BtnParent.Visible = True
                    Me.HDNQryVUAcronym.Value = CType(Session("ACRONYM"), String)
                    Call FnToolbarActions(Me.ToolTxt.Value, True)
                End If
                ' PRIMARYKEY is cleared after any string of three or more parts, so a parent key
                ' is used for at most one child load.
                Session("PRIMARYKEY") = Nothing
            Else
                Me.ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves the first letter of the current operation in Session("ParentPgAction"), with "G"
    ''' mapped to "N". The temporary tag in ViewState is preferred when it holds a non-empty value.
    ''' FnRetSessionVar reads this entry back.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(CType(ViewState("OprtnTagTemp"), String), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(ViewState("OprtnTagTemp")), 1)
                End If
            Else
                If Left(CType(FnRtnColValue("evOprtnTag"), String), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(FnRtnColValue("evOprtnTag")), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetSessionVar()
        Try
            ' A screen of type "V" always reopens as "V", whatever action the parent page stored.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = CType(Session("ParentPgAction"), String)
            End If
            ' The restored action is written into the entity values and copied back into the
            ' dataset, so the next XML request carries it.
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the page values to FnSetToDB and returns element 0 of the reply. Element 1 is XML
    ''' parsed back into ColnEntVar, dsFlds and StrRtnErrMsg, so the page sees any server-side
    ''' changes and messages.
    ''' </summary>
    Public Function FnSaveValues()

        Dim strDBOperationInsert() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationInsert = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationInsert(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationInsert(0)
            FnExecuteTask(False)
        Catch
            Throw

        End Try
    End Function

    ''' <summary>
    ''' Fetches the record through FnFetchFrmDB, refreshes the page objects from reply element 1 and
    ''' returns element 0.
    ''' </summary>
    Public Function FnRetValues() As String

        Dim strDBOperationSelect() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationSelect = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationSelect(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationSelect(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues exactly. Which records come back depends only on the values
    ''' held in ColnEntVar and dsFlds when it is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String

        Dim strDBOperationSelect() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationSelect = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationSelect(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationSelect(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues. The history request differs only through the entity values,
    ''' such as the operation tag, set before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String

        Dim strDBOperationSelect() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationSelect = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationSelect(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationSelect(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues. Draft records are told apart only by the entity values set
    ''' before the call.
    ''' </summary>
    Public Function FnGetDraftValues() As String

        Dim strDBOperationSelect() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationSelect = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationSelect(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationSelect(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends the current values to FnDeleteFrmDB. The reply is handled like the other calls:
    ''' element 1 refreshes the page objects and element 0 is returned.
    ''' </summary>
    Public Function FnDeleteValues() As String

        Dim strDBOperationDelete() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            strDBOperationDelete = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strDBOperationDelete(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Return strDBOperationDelete(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region


End Class
End Namespace
