Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Data
Imports System.Math
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.Page
Imports System.Runtime.CompilerServices
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Diagnostics
Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM
Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn
    Inherits System.Web.UI.Page

#Region " --[ Project Specific Variable Definitions ]--"
    'Delimeter Declarations[Before HardCoding Delimeter Directly, Declare here & use it]
#End Region

#Region " --[ Page Controls ]--"
#End Region

#Region "--[ Start of Screen level User Defined Functions ]--"

#Region "Screen Level Generic Methods"
    Private Function FnInitScrSessions()
        Try
            ' The old hidden value is read before it is overwritten, so each of the four parts can
            ' fall back to what the previous request held. The result is always "MID|SCR|MPT|ACR".
            ' A postback without query strings keeps all four prior parts, and a fresh MID
            ' replaces only part 1.
            Dim StrSubVal As String = HdnPageQryStrVal.Value                    'Will hold existing Query strings
            If Request.QueryString("MID") <> "" Then                            'if "M" value in Quesry string
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"       'hold "M" key in hidden value
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrSubVal, 1) & "|"    'Get Previous Module Value 
            End If
            If Request.QueryString("SCR") <> "" Then                            'if "S" value in Quesry string
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"      'hold "S" key in hidden value
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrSubVal, 2) & "|"   'Get Previous Screen Value 
            End If
            If Request.QueryString("MPT") <> "" Then                            'if "MPT" value in Quesry string
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"      'hold "MPT" key in hidden value
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrSubVal, 3) & "|"   'Get Previous Main Page Tag Value 
            End If
            If Request.QueryString("ACR") <> "" Then                            'if "ACR" value in Quesry string
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")            'hold "ACR" key in hidden value
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrSubVal, 4)         'Get Previous Screen Tag Value 
            End If
            ' HdnStrTag is left untouched when part 4 is empty, so an earlier tag survives.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then            'if "Screen Tag" key value exists
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)    'Pass to Temp Local Hidden Control
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            ' Ctrl is late bound and must expose Checked. The result is always "Y" or "N".
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)     'Control & its string value [from DB]
        Try
            ' Only an exact "Y" checks the box. A value of "y", blank or Nothing clears it.
            If CtrlValue = "Y" Then 'Test value is obtained from Server : Set the CheckBox ON
                Ctrl.Checked = True
            Else                    'Test value is obtained from Server : Set the CheckBox OFF
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        'This function is used as NOT Allow Blank Space[VbCrLf] at Start and End of the String
        Try
            ' DBNull becomes "" for String and 0 for the four numeric type names. Any other type
            ' name leaves the value as it is.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then strValue = 0
            End Select
            ' Line breaks are removed anywhere in the value, not only at the ends. For example,
            ' "A" & vbCrLf & "B " gives "AB". The result is a string even for numeric types, so 0
            ' comes back as "0".
            strValue = Replace(strValue, vbCrLf, "")        'Remove CrLf
            strValue = Replace(strValue, vbCr, "")          'Remove Cr
            strValue = Replace(strValue, vbLf, "")          'Remove Lf
            Return Trim(strValue)                           'Cut of Space (Chr(32))
        Catch
            Throw
        End Try
    End Function
    Private Function FnVerifyChildPage()
        Try
            ' Any CHILD value other than exactly "YES" or "NO" leaves IsChildPage as it was.
            ' ViewState keeps the result across postbacks.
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
            Dim strScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)               'retrieve screen value
            ' Session keys are prefixed by the screen value, so screens sharing a session keep
            ' separate entries. Both keys must be present before anything changes.
            If Session(strScr & "PrntTlBarAXN") IsNot Nothing Then                          'if prnt tlbar action exists
                If Session(strScr & "CALLED") IsNot Nothing Then                            'if "CALLED" value exists
                    FnChangeColValues("evOprtnTag", CStr(Session(strScr & "PrntTlBarAXN")), False) 'Change value of Operation Tag
                    ProcRetKeyFldValFrmSes(CStr(Session(strScr & "CALLED")))                       'Call Method to extract Key Values from Session object
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    'Purpose      :   Builds the JScript calls that set the properties of the controls
    '                 listed in the OM Task Groups table
    'Parameters   :   [1] DataSet Object holding the OM Task Groups table
    'Return       :   String having Task Groups Property
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim LngCtr As Integer                             'Row Counter
            Dim StrOMTaskGroupsProp As String                 'Used to hold each Task Group Activities
            For LngCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1 'For each Controls which have row in OMTASK DataTable
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(LngCtr)  'Get Current Row 
                Dim StrCtlID, StrEnBul, StrVisibl, StrReadOnl, StrRHide, StrClearCtl, StrFocus2Ctl As String   'Used to hold Control Property Values
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(dr("CTLID"), "String"))                         'Move Control ID `From` DataRow      [Mandatory Activity]
                StrEnBul = LCase(Trim(FnChkDBNull(dr("ENABLE"), "String")))                 'Move Enable Value `From` DataRow    [Mandatory Activity]
                StrVisibl = LCase(Trim(FnChkDBNull(dr("VISIBLE"), "String")))                'Move Visible Value `From` DataRow   [Mandatory Activity]
                StrReadOnl = LCase(Trim(FnChkDBNull(dr("READONLY"), "String")))              'Move ReadOnly Value `From` DataRow  [Mandatory Activity]
                StrRHide = LCase(Trim(FnChkDBNull(dr("ROWHIDE"), "String")))              'Move Rowhide Value `From` DataRow  [Mandatory Activity]
                StrClearCtl = LCase(Trim(FnChkDBNull(dr("CLEARCTL"), "String")))            'Move ClearCtl Value `From` DataRow  [Mandatory Activity]
                StrFocus2Ctl = Trim(FnChkDBNull(dr("FOCUSTOCTRL"), "String"))               'Move Focus Sequence value `From` DataRow [Can be left blank as this is Final step before databinding]
                If StrCtlID <> "" Then                                                      'if `Control ID` is not blank process it
                    ' One JScript call is built per row that has a non-blank control ID. All flag
                    ' values are lower-cased, while the control ID keeps its case. Rows with a
                    ' blank ID are skipped even when they name a focus control.
                    StrOMTaskGroupsProp += "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnBul & "','" & StrVisibl & "','" & StrReadOnl & "','" & StrRHide & "','" & StrClearCtl & "')" & vbCrLf
                    If StrFocus2Ctl <> "" Then   'Focus Control Specification exists
                        ' When several rows name a focus control, the last one wins, because each
                        ' row overwrites ViewState and calls SetFocus again.
                        ViewState("FocusToCtrl") = StrFocus2Ctl
                        SetFocus(StrFocus2Ctl)    'Focus Sequence is Given
                    End If
                End If
                dr = Nothing
            Next
            ' Returns Nothing when no row qualifies. Callers that compare the result with "" treat
            ' Nothing as empty.
            Return StrOMTaskGroupsProp
        Catch
            Throw
        End Try
    End Function

    'Purpose      :   Template for regitration of start up script to load OM_Tasks
    'Parameters   :   Dataset object holding the master task groups table
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroupsProp As String = FnOMTaskGroupsProp(dsFlds)               'DataSet Holding OMTASKS
            ' Nothing compares equal to "" here, so an empty task table registers no script and
            ' leaves ViewState("OMTaskGroup") unchanged.
            If (StrOMTaskGroupsProp <> "") Then                                             'if not null
                ' Both branches store the same script. The flag only tells ProcRegStartOMTask
                ' whether the "OMTask" key is already registered.
                If IsStartupScriptRegistered("OMTask") = False Then                         'App wide Startup script registration
                    ViewState("OMTaskGroup") = StrOMTaskGroupsProp                          'Hold JScript String in ViewState
                    ProcRegStartOMTask(StrOMTaskGroupsProp, False)                          'Register Startup Call to load the State of Controls
                Else
                    ViewState("OMTaskGroup") = StrOMTaskGroupsProp                          'Hold JScript String in ViewState
                    ProcRegStartOMTask(StrOMTaskGroupsProp, True)                           'Register Startup Call to load the State of Controls
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim isElFound As Boolean                                             'Set false below since element is not yet found
        Dim xmlListEl As XmlNodeList                                         'List of Nodes from XML 
        Dim xmlNodeEl As XmlNode                                             'Single Node
        Try
            isElFound = False
            ' In VB an empty string equals Nothing, so an empty ResValue also keeps the default
            ' caption.
            If Not ResValue = Nothing Then                                       'if not nothing
                ' Only the first PageCtlCaption under the matching Table node is changed, and the
                ' XML document is edited in place. ResValue is returned only when that element
                ' existed.
                xmlNodeEl = xmlDoc.SelectSingleNode("DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName")  'go to respective Node
                If Not IsNothing(xmlNodeEl) Then                                 'if node found
                    xmlListEl = xmlNodeEl.ParentNode.SelectNodes("PageCtlCaption")                              'get label field of this Node
                    If xmlListEl.Count > 0 Then                                                     'If label dield exists
                        xmlListEl.Item(0).InnerText = ResValue                                      'Assign the given Caption 
                        isElFound = True                                                            'Since element is found in XML, assign value to Label and turn on flag
                    End If
                End If
            End If
            If isElFound Then                                                    'If Value is assigned and Found in XML
                Return ResValue                                                  'Replace default Captions 
            End If
            Return strCaptn
        Catch
            Throw
        End Try
    End Function
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                ' evOMSessionValue holds "key|value" pairs separated by commas. For example,
                ' "A|1,B|2" sets Session("A") to "1" and Session("B") to "2". A value cannot
                ' itself contain a comma.
                Dim StrArSessions As String() = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim lngI As Integer
                Dim lngCnt As Integer = StrArSessions.Length - 1
                For lngI = 0 To lngCnt
                    If StrArSessions(lngI) <> "" Then
                        Dim StrKeyVal(2) As String
                        StrKeyVal = FnSplit(StrArSessions(lngI), "|")
                        ' An entry without "|" is skipped. Only the first two pieces are
                        ' used, so "K|V|X" stores V under K. Empty entries, such as one after a
                        ' trailing comma, are skipped, and an empty key stores nothing.
                        If StrKeyVal.Length > 1 AndAlso StrKeyVal(0) <> "" Then Session(StrKeyVal(0)) = StrKeyVal(1)
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            ' VB Split returns a one-element array holding "" for an empty value, never an empty
            ' array.
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    'Purpose      :   This routine is to used to Populate the combo or List type Controls
    'Parameters   :   1. The control name whose values have to be populated
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Each combo is mapped to its lookup purpose code, and any other control ID is
            ' ignored.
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
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then                                        'DynToolBar not Nothing
                    Dim strTemp() As String = Split(HdnDynTlBrChange.Value, "#")            'Split the string
                    ' HdnDynTlBrChange holds "mode#...", and only its first field is compared with
                    ' the current toolbar mode.
                    If Not strTemp(0) = ToolTxt.Value Then                              'if current Mode is not the Mode at which Error is found: Happens only when error occured in Edit Mode
                        ' The value is parked in ViewState and the hidden field cleared, so the
                        ' same message is not raised again on the next postback.
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value                      'Put in Viewstate
                        HdnDynTlBrChange.Value = ""                                         'Clear the Hidden Variable : preventing duplicate raise of error message
                    End If
                End If
            Else
                ' The parked value is restored only when it was recorded in the current toolbar
                ' mode. It is then cleared, so it is restored only once.
                If ViewState("DynTlBar") <> "" Then                                         'ViewState not Empty
                    Dim strTemp() As String = Split(ViewState("DynTlBar"), "#")             'Split the Value ; Done if Error is thrown back from Save in the edit mode
                    If strTemp(0) = ToolTxt.Value Then                              'Error was thrown on edit mode alone
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")                      'Transfer back to Hidden variable to restore the mode of the toolbar
                        ViewState("DynTlBar") = ""                                          'Clear the Viewstate
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Code For Filling up the Combo"
    'Purpose :To  fill the Combo with the master data values

    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            ' The current selection is read before Items.Clear so that a refill keeps what the
            ' user picked. With nothing selected, the empty value picks "<Select>" again.
            Dim StrSelText As String = "<Select>"
            Dim StrSelValue As String = ""
            Dim DsLokup As DataSet
            Dim I, J As Integer
            ' The time stamp goes into the collection before FuncSetXMLString builds the request,
            ' so the lookup request carries it. The format is the date, two spaces, then the time
            ' of day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            DsLokup = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrSelText = ctrlName.SelectedItem.Text
                StrSelValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If DsLokup.Tables.Count > 0 Then
                With DsLokup.Tables(0)
                    If .Rows.Count > 0 Then
                        J = .Rows.Count - 1
                        For I = 0 To J
                            ' With two or more columns, column 0 is the shown text and column 1
                            ' the value, and any further columns are ignored. A single column
                            ' serves as both text and value.
                            If .Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(.Rows(I)(0), .Rows(I)(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(.Rows(I)(0), .Rows(I)(0)))
                            End If
                        Next
                    End If
                End With
            End If
            ' A value kept above that is not among the new items leaves nothing selected. On
            ' a first fill the kept value is "", which matches the "<Select>" entry added above.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrSelValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(StrSelValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Code For EditMode"
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intCtr As Integer
            Dim strSplit() As String = Split(KeyWords, StrSeperator)
            Dim intCount As Integer = strSplit.Length - 1
            ' Parts 0 and 1 are not read here. With fewer than six parts the remaining controls
            ' keep their values, and parts past 5 are ignored. For example, parts {a, b, "C",
            ' "17", "T5"} give ToolTxt "M", HDNIBTNo "17" and TXTFASTxnID "T5", and leave
            ' LBLBusnDt as it was.
            For intCtr = 3 To intCount                          'Key values start from index 3 : index 2 holds the Toolbar Mode
                Select Case intCtr
                    Case 3
                        HDNIBTNo.Value = strSplit(3).ToString
                    Case 4
                        TXTFASTxnID.Text = strSplit(4).ToString
                    Case 5
                        LBLBusnDt.Text = strSplit(5).ToString
                End Select
            Next
            If strSplit.Length > 2 Then
                Dim strTemp = strSplit(2)
                ' Mode "C" is loaded as "M" and an empty mode as "Z". Any other code passes
                ' through unchanged.
                If strTemp = "C" Then
                    ToolTxt.Value = "M"
                ElseIf strTemp = "" Then
                    ToolTxt.Value = "Z"
                Else
                    ToolTxt.Value = strSplit(2) 'Modify Value = "M" : normal edit load.
                End If
                ' Only when the caller left a primary key in session is the parent button shown
                ' and the toolbar switched to the loaded mode.
                If Not Session("PRIMARYKEY") Is Nothing Then                        'if PK exists
                    HDN_HDU_PK_ID.Value = CStr(Session("PRIMARYKEY"))               'store in hidden field to hold on transaction DB PK
                    BtnParent.Visible = True                                        'Call to save Parent Needs to be SHOWN.
                    HDNQryVUAcronym.Value = CStr(Session("ACRONYM"))
                    FnToolbarActions(ToolTxt.Value, True)                           'Set Modify mode after pageload from Old Txns
                End If
                ' The key is cleared whether or not it was present, so a later load of the page
                ' does not reuse it.
                Session("PRIMARYKEY") = Nothing                                     'Clear PK from Session
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "--[ TOD ROUTINE ]--"
    Public Function FnAsgnSessionVar()
        Try
            If ViewState("OprtnTagTemp") <> Nothing Then
                ' An operation tag of "G" is passed to the parent as "N", and any other tag passes
                ' its first letter. ViewState("OprtnTagTemp") wins over evOprtnTag, but an empty
                ' one counts as Nothing and falls back.
                If Microsoft.VisualBasic.Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Microsoft.VisualBasic.Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Microsoft.VisualBasic.Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Microsoft.VisualBasic.Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    Public Function FnRetSessionVar()
        Try
            ' Screen type "V" forces view mode regardless of what the parent stored. The tag is
            ' updated before FnAssignToDataset runs.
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

    Public Function FnSaveValues()
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' strArr(0) is the result handed back to the caller, and strArr(1) is the response
            ' XML. The response is unpacked into ColnEntVar and dsFlds before FnExecuteTask runs.
            Dim strArr() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)        'Call to TD save 
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)   'Un Mask XML Values : Message from TDll
            FnSaveValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strArr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call TD fetch all 
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)                  'Un Mask XML Values : Message from TDll
            FnRetValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' This sends the same fetch as FnRetValues and adds nothing to the request. Whatever
            ' selects unauthorised records must already be in ColnEntVar or dsFlds.
            Dim strArr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call TD fetch all 
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)                  'Un Mask XML Values : Message from TDll
            FnGetUnauthorised = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' This is the same fetch as FnRetValues. Whatever selects history records must already
            ' be in ColnEntVar or dsFlds.
            Dim strArr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call TD fetch all 
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)                  'Un Mask XML Values : Message from TDll
            FnGetHistoryValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' This is the same fetch as FnRetValues. Whatever selects draft records must already
            ' be in ColnEntVar or dsFlds.
            Dim strArr() As String = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call TD fetch all 
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)                  'Un Mask XML Values : Message from TDll
            FnGetDraftValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()                                      'Assigns XML values into Datasets tables
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' This follows the same sequence as the save, with the delete call in its place.
            Dim strArr() As String = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Call TransAction
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)                  'Un Mask XML Values : Message from TDll
            FnDeleteValues = strArr(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
