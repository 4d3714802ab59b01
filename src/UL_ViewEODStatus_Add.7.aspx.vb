' Turns XML error messages into client-side message boxes, rebuilds a pipe-delimited page query
' string in a hidden field, generates client script for task-group control states from a dataset,
' and passes toolbar actions between parent and child pages through session and view state.
' StrRtnErrMsg is the shared message XML: FnShowMsgPage reads it, may append text to it through
' FnSetTagValue, registers a startup script from it and keeps it in view state. FnGetItAction
' reads the parent page's session entries and hands the key string to ProcRetKeyFldValFrmSes,
' which dispatches to FnToolbarActions. FnSaveValues sends the dataset to objOMan, parses the
' reply back into dsFlds and StrRtnErrMsg, and then calls FnExecuteTask.
#Region " Imports"

Imports TTUtils.CommonFunctions
Imports System.Xml
Imports TTUtils
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Web
Imports TTUtils.CompFacts
Imports TTUtils.CFEventArgs
Imports TTUtils.CFEventString
Imports DAL_FAS
Imports FAS.OM
Imports System.Configuration
Imports System.Math


#End Region

Namespace WELNONO
Partial Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~ Declare Optional Variables   -   Start ~~~~~~~~~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~


    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~ Declare Optional Variables/Object    -   End  ~~~~~~~~~~~~~~~~
    '~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~~

    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        ' Fills the three ByRef outputs from ERRMSG/MSGBOXSET. If ERRMSG or a child element is
        ' missing, Item yields Nothing and the property access throws, which is rethrown.
        ' FnShowMsgPage passes its variables in the order strFn, strEvent, StrDefault, so strEvent
        ' receives DEFFOCUS and StrDefault receives DEFEVENT.
        Try
            Dim XMsgSettings As Xml.XmlElement
            XMsgSettings = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XMsgSettings.Item("BTNTYPE").InnerText
            StrDefFocus = XMsgSettings.Item("DEFFOCUS").InnerText
            StrDefEvent = XMsgSettings.Item("DEFEVENT").InnerText
            XMsgSettings = Nothing
        Catch Ex As Exception
            Throw
        End Try
    End Function
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try

            Dim xDoc As New Xml.XmlDocument
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(StrRtnErrMsg)
            Dim xNode As Xml.XmlNode
            xNode = xDoc.SelectSingleNode("ERRMSG")
            Dim strFn As String
            Dim strEvent As String
            Dim StrDefault As String

            ' Settings carried inside the message itself take precedence over the choice made from
            ' the action code below.
            If xNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xDoc, strFn, strEvent, StrDefault)
            Else
                '//*** Added Action 'C' and 'A' for BR Exception message ***
                Select Case Action
                    ' These action codes give a single OK button. An action not listed in either
                    ' Case leaves all three settings unset, so empty strings are concatenated into
                    ' the script.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        strFn = "ok"
                        strEvent = "ok"
                        StrDefault = "ok"
                    Case "C", "A"
                        Dim blnIsMsgExist As Boolean
                        ' For C and A, a BREXCEPTIONS message becomes a yes/no prompt. The
                        ' question is appended to the existing MSGVALUE text, and "no" is passed
                        ' as the last script argument.
                        blnIsMsgExist = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If blnIsMsgExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            strFn = "yesno"
                            strEvent = "yes"
                            StrDefault = "no"
                        Else
                            strFn = "ok"
                            strEvent = "ok"
                            StrDefault = "ok"
                        End If
                End Select
            End If

            ''//*** Added to show MsgBox After opening of another window in read-only mode.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                Dim StrScript As String
                ' JavaScriptStringEncode escapes quotes and line breaks so the XML can sit inside
                ' a single-quoted JavaScript literal. The three button settings are inserted as
                ' they are.
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & strFn & "', 'Alert',true,'" & strEvent & "','" & StrDefault & "');"

                ' The screen type comes from ViewState ScrType first. Otherwise it is "Y" when
                ' blnHasChildPage is set, and "N" otherwise. An empty string in view state counts
                ' as unset because it compares equal to Nothing.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    Dim sTemp As String
                    If Not Me.ViewState("ScrType") = Nothing Then
                        sTemp = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        sTemp = "Y"
                    Else
                        sTemp = "N"
                    End If
                    HdnScrType.Value = Trim(sTemp)
                    StrScript = StrScript & "FnAfterTBaction('" & Trim(sTemp) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ToolTxt.Value = ViewState("PreTBAction")

                    Dim sTemp As String
                    If Not Me.ViewState("ScrType") = Nothing Then
                        sTemp = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        sTemp = "Y"
                    Else
                        sTemp = "N"
                    End If
                    HdnScrType.Value = Trim(sTemp)

                    StrScript = StrScript & "objTB.Build('" & Trim(sTemp) & "');" _
                                 & "objTB.fnChangeTBBtn('" & Trim(sTemp) & "');"
                End If

                StrScript = StrScript & "</SCRIPT>"
                ' ASP.NET keeps only the first startup script registered under a key in a request,
                ' so a second call with ErrorMsg in the same request adds nothing. The view-state
                ' copy keeps the message available on the next postback.
                RegisterStartupScript("ErrorMsg", StrScript)
                Me.ViewState.Add("StrRtnErrMsg", StrRtnErrMsg)

            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE text plus value. MSGVALUE is
    ''' read whatever TagName is. For example, MSGVALUE "Limit exceeded." with value " Do You Want
    ''' to Continue? " becomes "Limit exceeded. Do You Want to Continue? ". Assigning InnerXml
    ''' parses the text as markup, and a missing TagName element leaves xnod as Nothing, so the
    ''' assignment throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim Xdoc As New Xml.XmlDocument
            Xdoc.XmlResolver = Nothing
            Xdoc.LoadXml(XMLStr)
            Dim xnod As Xml.XmlElement = Xdoc.GetElementsByTagName(TagName).Item(0)
            xnod.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return Xdoc.InnerXml
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Searches the whole document for the first element with that name and returns its InnerXml,
    ''' so entities stay escaped (for example &amp;amp;). Returns "" when no such element exists.
    ''' Malformed XML throws from LoadXml.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim vNodes As Xml.XmlNodeList
            Dim xDoc As New Xml.XmlDocument
            Dim Node As Xml.XmlNode
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(Str)
            vNodes = xDoc.GetElementsByTagName(TagName)
            If vNodes.Count > 0 Then
                Node = vNodes(0)
                Return Node.InnerXml
            Else
                Return ""
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' The position is 1-based over the pipe-split value. For "M1|S2|P3|R4", position 2 returns
    ''' "S2" and position 5 returns "". A position of 0 or less indexes below zero and throws.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrSplitVal(4) As String
            StrSplitVal = Split(Value, "|")
            If StrSplitVal.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrSplitVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If

        Catch Ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Passes the session's UNQID together with the screen id and key fields to objUIFunctions and
    ''' returns its result unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each field comes from the query string when
    ''' present, otherwise from the previous hidden value, so the fields survive postbacks that
    ''' carry no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrQryVal As String
            ' The old value is captured first because the hidden field is overwritten piece by
            ' piece below, and its fallbacks must read the value from before the rebuild.
            StrQryVal = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = (Request.QueryString("MID")) & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrQryVal, Enu_HQSTRS.MID) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & (Request.QueryString("SCR")) & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrQryVal, Enu_HQSTRS.SCR) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & (Request.QueryString("MPT")) & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrQryVal, Enu_HQSTRS.MPT) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & (Request.QueryString("ACR"))
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrQryVal, Enu_HQSTRS.ACR)
            End If
            ' HdnStrTag changes only when the ACR field is non-empty. Otherwise it keeps its
            ' previous value.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR)
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Checked is read by late binding, so a control without a Checked property throws. Only True
    ''' gives "Y".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Any value other than exactly "Y" (for example "y" or "") unchecks the control.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' The type name is trimmed and compared case-insensitively. DBNull becomes "" for String and 0
    ''' for the listed numeric types. CR and LF characters are then removed and the result is
    ''' trimmed, so " A" &amp; vbCrLf &amp; "B " returns "AB", and a numeric 0 comes back as the
    ''' string "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            StrType = UCase(Trim(StrType))
            If StrType = UCase("String") Then
                If IsDBNull(strValue) Then
                    strValue = ""
                End If
            ElseIf StrType = UCase("Int16") Or StrType = UCase("Int32") Or StrType = UCase("Int64") Or StrType = UCase("Double") Then
                If IsDBNull(strValue) Then
                    strValue = 0
                End If
            End If

            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' With no CHILD parameter the page is treated as a parent. "YES" and "NO" set the flag, and
    ''' any other value leaves IsChildPage as it was before it is copied into view state.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                'Requested as Parent Page
                IsChildPage = False
            Else
                'This is Child Page
                If Request.QueryString("CHILD") = "YES" Then
                    IsChildPage = True
                ElseIf Request.QueryString("CHILD") = "NO" Then
                    IsChildPage = False
                End If
            End If

            ViewState("IsChildPage") = IsChildPage
        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''//*****
    ''Retrieving Key Field values from Parent Page Session and Setting it in Column List.
    ''//*****
    Private Function FnGetItAction()
        ' The parent page id is the SCR field of the hidden query string. Nothing happens unless
        ' both the parent's PrntTlBarAXN and CALLED session entries exist. The parent's toolbar
        ' action is written to evOprtnTag before the CALLED key string is dispatched.
        Try
            Dim strParentPgId As String
            strParentPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            If Not Session(strParentPgId & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strParentPgId & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strParentPgId & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strParentPgId & "CALLED"))
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Produces one FnTaskGroupsProp call per TBLOMTASK row with a non-empty CTLID, with the flag
    ''' columns lower-cased and the calls separated by CRLF. When no row qualifies, the
    ''' uninitialised string Nothing is returned, which callers comparing with "" treat as empty.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intCntr As Integer
            Dim StrScript As String
            '//******************************************************************************
            '// Procedure Name		:	FnOMTaskGroupsProp()	
            '// Parameters		    :	dsFlds
            '// Return Value		    :	StrScript
            '// Function/Procedure 	:	Function
            '// Project		        :	WELNONO
            '// Description			:	Function to go thru the dataset dsFlds and generate 
            '                           :   the java script necessary to execute the specified action
            '//******************************************************************************
            With dsFlds.Tables(Enu_XMLReadWrite.TBLOMTASK.ToString)
                Dim StrCtlId As String      'Javascript Function Calling
                Dim StrCtlEnable As String
                Dim StrVisible As String
                Dim StrRdOnly As String     'Checking Read Only
                Dim StrRwHide As String
                Dim StrClrCtl As String
                Dim StrFocusCtrl As String
                For intCntr = 0 To .Rows.Count - 1
                    With .Rows(intCntr)
                        StrCtlId = ""
                        StrCtlId = Trim(FnChkDBNull(.Item("CTLID"), "String"))

                        StrCtlEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))
                        StrVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))
                        StrRdOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))
                        StrRwHide = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))
                        StrClrCtl = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))
                        StrFocusCtrl = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))
                        If Not StrCtlId = "" Then
                            StrScript = StrScript & "FnTaskGroupsProp('" & StrCtlId & "','" & StrCtlEnable & "','" _
                            & StrVisible & "','" & StrRdOnly & "','" & StrRwHide & "','" & StrClrCtl & "')" & vbCrLf
                            ' Each row naming a focus control overwrites FocusToCtrl in view state
                            ' and calls SetFocus again, so the last such row wins.
                            If Not StrFocusCtrl = "" Then
                                Me.ViewState.Add("FocusToCtrl", StrFocusCtrl)
                                SetFocus(StrFocusCtrl)
                            End If
                        End If
                    End With
                Next intCntr
                Return StrScript
            End With
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The script is saved in view state either way. The Boolean passed to ProcRegStartOMTask is
    ''' True only when an OMTask startup script is already registered in this request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrNxTask As String
            StrNxTask = FnOMTaskGroupsProp(dsFlds)
            If Not StrNxTask = "" Then

                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState.Add("OMTaskGroup", StrNxTask)
                    ProcRegStartOMTask(StrNxTask, False)
                Else
                    ViewState.Add("OMTaskGroup", StrNxTask)
                    ProcRegStartOMTask(StrNxTask, True)
                End If
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Looks up the DETAIL/Table row whose PageCtlName equals StrName and, if it has a
    ''' PageCtlCaption, overwrites that caption in xmlDoc with ResValue and returns ResValue.
    ''' Otherwise it returns strCaptn unchanged. A ResValue of Nothing or "" skips the lookup,
    ''' because "" compares equal to Nothing.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim blnFound As Boolean = False
            Dim childNodes As XmlNodeList
            Dim XNode As Xml.XmlNode
            Dim StrXPath As String
            If Not ResValue = Nothing Then
                StrXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/" & "PageCtlName"
                XNode = xmlDoc.SelectSingleNode(StrXPath)
                If Not IsNothing(XNode) Then
                    childNodes = XNode.ParentNode.SelectNodes("PageCtlCaption")
                    If childNodes.Count > 0 Then
                        childNodes.Item(0).InnerText = ResValue
                        blnFound = True
                    End If
                End If
            End If
            If blnFound Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' evOMSessionValue holds comma-separated key|value pairs. For example, "Br|01,Yr|2" sets
    ''' Session("Br")="01" and Session("Yr")="2". Entries without a pipe or with an empty key are
    ''' skipped, and parts after the second are ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim CntrX As Integer
            Dim StrSessVal() As String
            If Not FnRtnColValue("evOMSessionValue") = ("") Then
                StrSessVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For CntrX = 0 To StrSessVal.Length - 1
                    If Not StrSessVal(CntrX) = ("") Then
                        Dim StrKeyValue(2) As String
                        StrKeyValue = FnSplit(StrSessVal(CntrX), "|")
                        If StrKeyValue.Length > 1 AndAlso Not StrKeyValue(0) = "" Then
                            Session(StrKeyValue(0)) = StrKeyValue(1)
                        End If
                    End If
                Next
            End If

        Catch Ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses the VB Split, so an empty string with a non-empty separator gives a one-element array
    ''' holding "".
    ''' </summary>
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch Ex As Exception
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case Else
            End Select
        Catch Ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' HdnDynTlBrChange holds a '#'-separated string whose first part is compared with ToolTxt. On
    ''' a normal call, a pending change for another action is moved into ViewState DynTlBar and the
    ''' hidden field is cleared. For example, "E#..." with ToolTxt "F" is parked. When called from
    ''' an error message, the parked value is restored only if its first part matches the current
    ''' ToolTxt, and the view-state copy is then emptied.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrArrTlBar() As String
            Dim StrArrStr() As String
            If Not IsFrmErrMsg Then
                If Not HdnDynTlBrChange.Value = "" Then
                    StrArrTlBar = Split(HdnDynTlBrChange.Value, "#")
                    If Not StrArrTlBar(0) = ToolTxt.Value Then
                        Me.ViewState.Add("DynTlBar", HdnDynTlBrChange.Value)
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If Me.ViewState("DynTlBar") <> "" Then
                    StrArrStr = Split(Me.ViewState("DynTlBar"), "#")
                    If StrArrStr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' KeyWords is split by StrSeperator, and the third part is the toolbar action. "C" runs the
    ''' "M" action while ToolTxt keeps "C". An empty action runs "Z". With fewer than three parts,
    ''' ToolTxt becomes "Z" and no action runs.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim CNTR As Integer
            Dim Arr_Keywords() As String

            '//**************************
            'KeywordS Sample value:::::(CompCode)#(TrNo)#(Action)
            '//**************************
            ' Where                       
            ' (CompCode) - Value in CrGrpID Field
            ' (TrNo)     - Value in OprCrGrpID Field
            ' (Action)   - MainTlBar Event Like E,F,D etc


            '// Extract data from Keywords
            Arr_Keywords = Split(KeyWords, StrSeperator)

            'Right now I am hard coding the number of Keys
            '//
            For CNTR = 3 To Arr_Keywords.Length - 1
            Next CNTR
            '//            

            ' Check the Operation to be performed
            If Arr_Keywords.Length > 2 Then
                ' The third field selects the action. Index 2 exists only because of the length
                ' check above.
                Select Case Arr_Keywords(2)
                    Case "C"
                        ToolTxt.Value = Arr_Keywords(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = Arr_Keywords(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"

            End If
        Catch Ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Takes the first character of ViewState OprtnTagTemp if it is set, otherwise of the
    ''' evOprtnTag column, and maps "G" to "N". For example, "GX" stores "N" and "E1" stores "E".
    ''' Session.Add replaces any earlier ParentPgAction.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            If Not ViewState("OprtnTagTemp") = Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session.Add("ParentPgAction", "N")
                Else
                    Session.Add("ParentPgAction", Left(ViewState("OprtnTagTemp"), 1))
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session.Add("ParentPgAction", "N")
                Else
                    Session.Add("ParentPgAction", Left(FnRtnColValue("evOprtnTag"), 1))
                End If
            End If
        Catch Ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reverses FnAsgnSessionVar. The stored action goes into ToolTxt and evOprtnTag before
    ''' FnAssignToDataset runs, so the dataset carries the restored action.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch Ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The dataset is refreshed and stamped before serialising. The reply must have at least two
    ''' elements: element 0 is returned, and element 1 is XML parsed back into dsFlds and
    ''' StrRtnErrMsg. FnExecuteTask then runs with False so the screen reflects the saved data.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            Dim strVal() As String

            FnAssignToDataset()
            ' The stamp is the date in Global_asax.DateFormat, then two spaces, then TimeOfDay
            ' text such as "14:05:09.1234567".
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now().TimeOfDay.ToString, False)
            strVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strVal(0)

            '// Retrieving values from Database to reflect changes on Screen
            FnExecuteTask(False)
        Catch Ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
