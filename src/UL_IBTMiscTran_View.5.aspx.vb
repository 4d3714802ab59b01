' Builds and keeps the screen's context for a transaction view page, moves the toolbar mode
' between session, view state and form controls, and runs the page's database calls. A
' pipe-delimited hidden field (HdnPageQryStrVal) carries module, screen, menu position and ACR
' across postbacks, and the screen code taken from it prefixes the session keys read when another
' screen returns here. Field-property rows from a dataset become client script calls registered at
' startup. Each database method first copies the controls into dsFlds through FnAssignToDataset,
' sends the dataset as XML through objOMan, parses the reply back into dsFlds, and only then runs
' FnExecuteTask.
#Region "Imports Directives"
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Math
Imports System.Decimal
Imports System.DateTime
Imports System.Exception
Imports System.Convert
Imports TTUtils.CultureInfo
Imports Resources_COMMON_PROCESS_User
Imports Resources_FAS_OVRLY_SCRN_User
Imports Resources_FAS_PROCESS_User
Imports Resources_FAS_SCRN_BODY_User
Imports Resources_FAS_SCRN_TOOLBAR_User
Imports TTClientScript
Imports TTClientScript.ClientScript
Imports TTCmnDB.DB
Imports System.Data.Odbc
#End Region

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page

#Region "Page level variables"
#End Region


#Region "Lifecycle Events"

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR", taking each part from the query string when
    ''' it is non-empty and otherwise from the previous hidden value, so postbacks without a query
    ''' string keep the context; for example ?SCR=S9 with an old value of "M1|S2|3|AB" gives
    ''' "M1|S9|3|AB".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is saved first because the field is overwritten at the next step,
            ' before the remaining parts are read from it.
            Dim HdnPageQryStrVal_OLD_Value As String = HdnPageQryStrVal.Value
            If Me.Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Me.Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(HdnPageQryStrVal_OLD_Value, Enumerations.PgQStrEntity.ModuleId) & "|"
            End If
            If Me.Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Me.Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(HdnPageQryStrVal_OLD_Value, Enumerations.PgQStrEntity.ScreenId) & "|"
            End If
            If Me.Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Me.Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(HdnPageQryStrVal_OLD_Value, Enumerations.PgQStrEntity.MenuPosition) & "|"
            End If
            If Me.Request.QueryString("ACR") <> "" Then
                ' ACR is the last part, so unlike the first three it gets no trailing pipe.
                HdnPageQryStrVal.Value &= Me.Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(HdnPageQryStrVal_OLD_Value, Enumerations.PgQStrEntity.ACR)

            End If
            ' HdnStrTag changes only when ACR is non-empty, so an empty ACR leaves the earlier tag
            ' in place.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works; a checked control gives "Y"
    ''' and anything else gives "N".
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

    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only an exact "Y" checks the control; "y", an empty string or any other value
            ' unchecks it.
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
    ''' For a type name of String, or of Int16, Int32, Int64 or Double (case and surrounding spaces
    ''' ignored), a DBNull becomes "" or 0; every line break is then removed and the result trimmed,
    ''' so " A" &amp; vbCrLf &amp; "B " gives "AB".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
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
            ' The CRLF pair is removed first, then any lone CR or LF, so no line-break character
            ' remains.
            strValue = Microsoft.VisualBasic.Strings.Replace(strValue, vbCrLf, "")
            strValue = Microsoft.VisualBasic.Strings.Replace(strValue, vbCr, "")
            strValue = Microsoft.VisualBasic.Strings.Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' This function is used to verify if the Page being opened is Child Page or Normal Page
    ''' </summary>
    Private Function FnVerifyChildPage()
        ' A CHILD value other than YES or NO leaves IsChildPage as it was; the result is kept in
        ' ViewState so later postbacks can read it.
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
    ''' This function is used to Get the Parent Page Action and pass the control to the function
    ''' ProcRetKeyFldValFrmSes to Retreive the Session variables and do the defined Action.
    ''' </summary>
    Private Function FnGetItAction()
        ' Acts only when both the parent toolbar action and the CALLED value exist in session
        ' under this screen's code; it records the parent action in evOprtnTag and then restores
        ' the key fields and mode from the CALLED value.
        Try
            Dim strScrCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            If Session(strScrCode & "PrntTlBarAXN") IsNot Nothing Then
                If Session(strScrCode & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strScrCode & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strScrCode & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp script line for each row with a non-empty CTLID, flags
    ''' lowercased; a row with CTLID "TXT1", ENABLE "N" and VISIBLE "Y" gives
    ''' FnTaskGroupsProp('TXT1','n','y',...). Rows without CTLID are skipped, their focus control
    ''' too, and with no rows the result is Nothing, which the caller treats as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrProp As String
            For i As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim rowFldProp As DataRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                Dim StrFocusCtrl As String = ""
                Dim strCtlID As String = Trim(FnChkDBNull(rowFldProp("CTLID"), "String"))
                Dim strENABLE As String = LCase(Trim(FnChkDBNull(rowFldProp("ENABLE"), "String")))
                Dim strVISIBLE As String = LCase(Trim(FnChkDBNull(rowFldProp("VISIBLE"), "String")))
                Dim strREADONLY As String = LCase(Trim(FnChkDBNull(rowFldProp("READONLY"), "String")))
                Dim strROWHIDE As String = LCase(Trim(FnChkDBNull(rowFldProp("ROWHIDE"), "String")))
                Dim strCLEARCTL As String = LCase(Trim(FnChkDBNull(rowFldProp("CLEARCTL"), "String")))
                StrFocusCtrl = Trim(FnChkDBNull(rowFldProp("FOCUSTOCTRL"), "String"))
                If strCtlID <> "" Then
                    StrProp &= "FnTaskGroupsProp('" & strCtlID & "','" & strENABLE & "','" & strVISIBLE & "','" & strREADONLY & "','" & strROWHIDE & "','" & strCLEARCTL & "')" & vbCrLf
                    ' When several rows name a focus control, SetFocus runs for each, and
                    ' ViewState keeps the last one.
                    If StrFocusCtrl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusCtrl
                        SetFocus(StrFocusCtrl)
                    End If
                End If
            Next
            Return StrProp
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroup As String = FnOMTaskGroupsProp(dsFlds)
            ' Both branches store the script in ViewState("OMTaskGroup"); the flag tells
            ' ProcRegStartOMTask whether a startup script named "OMTask" is already registered.
            If StrOMTaskGroup <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' When ResValue is given, finds the DETAIL/Table entry whose PageCtlName equals StrName,
    ''' overwrites its first PageCtlCaption inside xmlDoc and returns ResValue; a missing entry or
    ''' caption returns strCaptn unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnIsNodePresent As Boolean
        Dim XMLPageNodeList As XmlNodeList
        Dim XMLPageNode As XmlNode
        Try
            blnIsNodePresent = False
            ' In Visual Basic string comparison Nothing equals "", so an empty ResValue also keeps
            ' the original caption.
            If ResValue <> Nothing Then
                Dim strXMLPath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                XMLPageNode = xmlDoc.SelectSingleNode(strXMLPath)
                If Not IsNothing(XMLPageNode) Then
                    XMLPageNodeList = XMLPageNode.ParentNode.SelectNodes("PageCtlCaption")
                    If XMLPageNodeList.Count > 0 Then
                        XMLPageNodeList.Item(0).InnerText = ResValue
                        blnIsNodePresent = True
                    End If
                End If
            End If
            If blnIsNodePresent = True Then
                Return ResValue
            End If
            Return strCaptn
        Catch
            Throw
        End Try
    End Function
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim StrSesVal() As String
            Dim StrSesVariable() As String
            Dim i As Integer
            ' evOMSessionValue holds comma-separated "key|value" pairs; "A|1,B|2" sets
            ' Session("A")="1" and Session("B")="2".
            If FnRtnColValue("evOMSessionValue") <> "" Then
                StrSesVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For i = 0 To StrSesVal.Length - 1
                    If StrSesVal(i) <> "" Then
                        ReDim StrSesVariable(2)
                        StrSesVariable = FnSplit(StrSesVal(i), "|")
                        ' Empty entries, entries without a pipe and entries with an empty key are
                        ' skipped; parts after the second pipe are ignored.
                        If StrSesVariable.Length > 1 AndAlso StrSesVariable(0) <> "" Then
                            Session(StrSesVariable(0)) = StrSesVariable(1)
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
            Return Microsoft.VisualBasic.Strings.Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' HdnDynTlBrChange holds a "mode#..." value. Normally a pending change whose mode differs from
    ''' ToolTxt is parked in ViewState("DynTlBar") and the field is cleared. On the error-message
    ''' path a parked value is put back only if its mode equals the current ToolTxt, e.g. "E#x"
    ''' parked under "V" returns once ToolTxt is "E".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim StrSesVal() As String = Microsoft.VisualBasic.Strings.Split(HdnDynTlBrChange.Value, "#")
                    If StrSesVal(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim StrSesVal() As String = Microsoft.VisualBasic.Strings.Split(ViewState("DynTlBar"), "#")
                    If StrSesVal(0) = ToolTxt.Value Then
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
    ''' This function is used to set the values of the Key fields into the Web Controls
    ''' obtained from the Session value of the called screen.
    ''' </summary>
    ''' <remarks>This function uses the Global variable "StrSeperator" to seperate the Key Fields.
    ''' </remarks>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' Splits KeyWords on StrSeperator: part 2 is the toolbar mode, parts 3 to 5 fill the IBT
        ' number, FAS transaction id and business date, and parts 0 and 1 are not used here. The
        ' loop stops at the array end, so a short value fills only the fields present, and extra
        ' parts are ignored. For example p0;p1;E;100;T9;D1 gives mode "E".
        Try
            Dim StrSesVal() As String = Microsoft.VisualBasic.Strings.Split(KeyWords, StrSeperator)
            For i As Integer = 3 To StrSesVal.Length - 1
                Select Case i
                    Case 3
                        TXTIBTNo.Text = StrSesVal(3).ToString
                    Case 4
                        TXTFASTxnID.Text = StrSesVal(4).ToString
                    Case 5
                        TXTBusnDt.Text = StrSesVal(5).ToString
                End Select
            Next
            If StrSesVal.Length > 2 Then
                Select Case StrSesVal(2)
                    ' Mode "C" keeps ToolTxt as "C" but runs the toolbar actions for "M".
                    Case "C"
                        ToolTxt.Value = StrSesVal(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = StrSesVal(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' A value with fewer than two separators gives mode "Z" but, unlike the empty-mode case, does
                ' not call FnToolbarActions.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' This function is used to Assign the Toolbar Value to Session which is required to 
    ''' decide the action in the Detail Pages.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        ' Records the first character of ViewState("OprtnTagTemp") when set, else of evOprtnTag,
        ' as the parent action, with "G" stored as "N"; "GX" gives "N" and "EDIT" gives "E".
        Try
            ' Comparing to Nothing treats an empty string as unset, so an empty temporary tag
            ' falls through to evOprtnTag.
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
    ''' This function is used to return the value of the Toolbar back to the screen depending
    ''' on the Session Valiable Value and assigning it to the Tool Text Value.
    ''' </summary>
    Public Function FnRetSessionVar()
        ' A screen type of "V" forces view mode whatever the session holds; the mode is then
        ' written to evOprtnTag and the controls are copied into the dataset so both agree.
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

#Region "Begin CUD Operations"


    ''' <summary>
    ''' Sends the record to FnSetToDB. Element 1 of the reply is XML parsed back into dsFlds and
    ''' element 0 is returned as the status. FnAssignToDataset must run first, or stale control
    ''' values are serialised; the reply is parsed before FnExecuteTask so follow-up tasks see the
    ''' returned values.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as saving, but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Call-for-call identical to FnRetValues; which records come back depends only on what dsFlds
    ''' carries, such as evOprtnTag, not on this method.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence as FnRetValues, so history retrieval likewise depends on the values
    ''' already set in dsFlds.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same fetch sequence again; only the contents of dsFlds distinguish a draft request.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence through FnDeleteFrmDB; the reply is still parsed into dsFlds, so the controls
    ''' reflect what the delete call returned.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            Dim AryTmp() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            AryTmp = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(AryTmp(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = AryTmp(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
