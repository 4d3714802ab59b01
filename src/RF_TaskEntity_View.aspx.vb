Imports System.Xml
Imports System.Web.UI.WebControls
Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Change collection variant values.To add value to same key already exists,
    ''' please set "Append" to True.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' ColnEntVar must already be filled before this is called.
        Dim loop1, ArraySize As Integer
        Dim ChgValue
        Try
            ArraySize = UBound(ColnEntVar)
            ' Every entry with a matching NAME is updated, not only the first.
            For loop1 = 0 To ArraySize
                If ColnEntVar(loop1)("NAME") = ItemName Then
                    ChgValue = ColnEntVar(loop1)("INNERTEXT")
                    ' A Collection item cannot be assigned in place, so the value is removed and
                    ' added again under the same key.
                    ColnEntVar(loop1).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(loop1).Add(ChgValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(loop1).Add(ItemValue, "INNERTEXT")
                    End If

                End If

            Next

        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the first match, or "" when ColnEntVar is Nothing or no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim StrReturn As String
        Dim loop1, ArraySize As Integer
        Try
            StrReturn = ""
            If Not ColnEntVar Is Nothing Then
                ArraySize = UBound(ColnEntVar)
                For loop1 = 0 To ArraySize
                    If ColnEntVar(loop1)("NAME") = ItemName Then
                        StrReturn = CStr(ColnEntVar(loop1)("INNERTEXT"))
                        Exit For
                    End If
                Next
            End If
            Return StrReturn
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Root must be ERRMSG, and only its direct children are counted; returns False when none
    ''' match.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim objXrNde As XmlNode
        Dim XDoc As New XmlDocument, intLoop As Integer
        Try
            ' No resolver, so no external resource is fetched while loading.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            objXrNde = XDoc.SelectSingleNode("ERRMSG")
            intLoop = objXrNde.SelectNodes(MsgType).Count
            If intLoop > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' MSGBOXSET must contain BTNTYPE, DEFFOCUS and DEFEVENT, or this throws; results are returned
    ''' through the ByRef arguments.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, _
                   ByRef StrDefEvent As String)
        Dim XRoot As XmlNode, XR As XmlElement
        Try
            XRoot = XDoc.SelectSingleNode("ERRMSG")
            XR = XRoot("MSGBOXSET")
            StrBtnType = XR("BTNTYPE").InnerText
            StrDefFocus = XR("DEFFOCUS").InnerText
            StrDefEvent = XR("DEFEVENT").InnerText
            XR = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim strBtnType, StrDefFocus, StrDefEvent, StrRtnScr, ScrTyp As String
        Dim XDoc As New XmlDocument
        Dim XRoot As XmlNode
        Try
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            XRoot = XDoc.SelectSingleNode("ERRMSG")
            ' A MSGBOXSET block in the message overrides the action-based button defaults below.
            If XRoot.SelectNodes("MSGBOXSET").Count > 0 Then '' show error messages directly to msgbox ,if msgboxset tag is defined.
                Call FnMsgBoxSettings(XDoc, strBtnType, StrDefFocus, StrDefEvent)
            Else
                ' An action not listed in either case leaves the button type, focus and event
                ' empty.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        ''Display error message directly.
                        strBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A" ''Zero value ,but exceptions so show msgbox with ok,cancel option.
                        '' check exceptions 

                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            ' Appends the question to the existing message text, e.g. "Limit
                            ' exceeded." becomes "Limit exceeded. Do You Want to Continue? ".
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            strBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            ''Display error message directly.
                            strBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If

                End Select
            End If

            ' An "E" action with an empty MSGVALUE reloads from the dataset and registers no
            ' script, so ViewState("StrRtnErrMsg") keeps its previous value.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
                Exit Function
            End If

            StrRtnScr = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & _
                strBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "');"

            ''If proccess has,then handles firing of pre query and post query actions using FnAfterTBaction javascript function
            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                ' A screen type kept in ViewState takes precedence; otherwise "Y" is used when the
                ' page has a child page and "N" when it does not.
                If Me.ViewState("ScrType") <> Nothing Then ''No need to fire pre and post query actions, if origanal event itself is pre/post query.
                    ScrTyp = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        ScrTyp = "Y"
                    Else
                        ScrTyp = "N"
                    End If
                End If
                HdnScrType.Value = Trim(ScrTyp)
                StrRtnScr = StrRtnScr & "FnAfterTBaction('" & Trim(ScrTyp) & "');"
            Else
                ''If validation has,then prevents all actions after validations.Fires previous tbaction.
                If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' Restores the previous toolbar action so no action after the failed
                    ' validation goes ahead.
                    ToolTxt.Value = Me.ViewState("PreTBAction")  '' fire previous tb action ,in order to prevent all tb actions after validations.
                    If Me.ViewState("ScrType") <> Nothing Then
                        ScrTyp = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            ScrTyp = "Y"
                        Else
                            ScrTyp = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(ScrTyp)
                    StrRtnScr = StrRtnScr & "objTB.Build('" & Trim(ScrTyp) & "');" + "objTB.fnChangeTBBtn('" _
                        & Trim(ScrTyp) & "');"
                End If
            End If

            StrRtnScr = StrRtnScr & "</SCRIPT>"
            ' RegisterStartupScript keeps only the first script under a given key, so a second
            ' call for "ErrorMsg" in the same request is ignored.
            RegisterStartupScript("ErrorMsg", StrRtnScr)
            ' The stored message is the final text, including any question appended for a
            ' BRExceptions message.
            Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim XRoot As XmlDocument, XR As XmlElement
        Try
            XRoot = New XmlDocument
            XRoot.XmlResolver = Nothing
            XRoot.LoadXml(XMLStr)
            ' Only the first element with this tag is changed; if there is none, XR is Nothing and
            ' the assignment throws.
            XR = XRoot.GetElementsByTagName(TagName).Item(0)
            ' The new content is always the current MSGVALUE text followed by value, and since it
            ' is set as InnerXml any markup in value is parsed.
            XR.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XRoot.InnerXml
        Catch ex As Exception
            Throw
        End Try

    End Function
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim XRoot As XmlDocument, XNList As XmlNodeList
        Try
            XRoot = New XmlDocument
            XRoot.XmlResolver = Nothing

            XRoot.LoadXml(Str)
            XNList = XRoot.GetElementsByTagName(TagName)
            If XNList.Count > 0 Then
                ' InnerXml, so child markup comes back as text; an absent tag gives "".
                Return XNList(0).InnerXml
            Else
                Return ""
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Split String and return value based on "ForMenuOrScreenOrPath"
    ''' </summary>
    ''' <param name="Value">String to be splited</param>
    ''' <param name="ForMenuOrScreenOrPathOrRights">1- MenuId,2-ScreenId,3-Path,4-Rights</param>
    ''' <returns>String</returns>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        ' Index is 1-based and must be 1 to 4. Example: "M1|S2|P3|R4" with 2 gives "S2"; a value
        ' with fewer parts gives "".
        Dim StrArray(4) As String
        Try
            StrArray = Split(Value, "|")
            If StrArray.Length >= ForMenuOrScreenOrPathOrRights Then
                Return (StrArray(ForMenuOrScreenOrPathOrRights - 1))
            End If
            Return ""
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Check Authorized status and modify the query sting 
    ''' </summary>
    ''' <param name="ScrId">Screen ID</param>
    ''' <param name="KeyFields"> Keys Fields with pipe (|) seperator,
    ''' Here the key field should be separated by "|"</param>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Initalise Screen Sessions by Which menuid will be stored in the session variable
    ''' and screen will be stored in "HdnPageQryStrVal" hidden variable seperated by "|" symbol
    ''' </summary>
    Private Function FnInitScrSessions()
        ' Builds "MID|SCR|MPT|ACR", taking each part from the query string when it is given and
        ' otherwise from the previous hidden value, so the values survive postbacks without a
        ' query string. Example: previous "10|S5|Home|RW" and MID=12 gives "12|S5|Home|RW".
        Dim StrTmpSrvltPages As String
        Try
            StrTmpSrvltPages = HdnPageQryStrVal.Value
            ' A missing query string key returns Nothing, and Nothing = "" is True, so a missing
            ' and an empty value both fall back to the old part.
            If Not (Request.QueryString("MID") = "") Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTmpSrvltPages, 1) + "|"
            End If


            'Check multiple querystring
            If Not (Request.QueryString("SCR") = "") Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrTmpSrvltPages, 2) + "|"
            End If


            If Not (Request.QueryString("MPT") = "") Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrTmpSrvltPages, 3) + "|"
            End If

            If Not (Request.QueryString("ACR") = "") Then
                ' The rights part is last and gets no trailing separator.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value + FnRetPageHdnVal(StrTmpSrvltPages, 4)
            End If

            ' HdnStrTag is only overwritten when rights are present; otherwise it keeps its
            ' earlier value.
            If Not (FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "") Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Return Hidden control value for Checkbox value
    ''' </summary>
    ''' <param name="Ctrl"></param>
    ''' <returns>string YES OR NO</returns>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        ' Ctrl is late bound and must have a Checked property.
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            End If
            Return "N"
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Set Hidden value to Check box
    ''' </summary>
    ''' <param name="Ctrl"></param>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Any value other than "Y", including "" and "y", unchecks the box.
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
    ''' Returns String or Integer value by given type 
    ''' </summary>
    ''' <param name="strValue">Value to validate</param>
    ''' <param name="StrType">Type of the Value</param>
    ''' <returns>Object</returns>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            ' DBNull becomes "" or 0 for the listed types; line breaks are then removed and the
            ' result trimmed, so 0 comes back as "0".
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
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return (Trim(strValue))
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnVerifyChildPage()
        Try
            ' Absent gives False, "YES" and "NO" set it, any other value leaves IsChildPage as it
            ' was.
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf (Request.QueryString("CHILD") = "YES") Then
                IsChildPage = True
            ElseIf (Request.QueryString("CHILD") = "NO") Then
                IsChildPage = False
            End If
            Me.ViewState("IsChildPage") = IsChildPage

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnGetItAction()
        Dim CallFrom As String
        Try
            CallFrom = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) ''Pass Screen no

            ' Session keys are prefixed with the screen id, and both must exist; the operation tag
            ' is set before the key values and toolbar action are applied.
            If Not Session(CallFrom + "PrntTlBarAXN") Is Nothing Then
                If Not Session(CallFrom + "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(CallFrom + "PrntTlBarAXN"))
                    ProcRetKeyFldValFrmSes(Session(CallFrom + "CALLED"))
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Get Only Enable and Visible OddNode values from Dataset and form 
    ''' the java script functions to enable and disable the controls
    ''' </summary>
    ''' <param name="dsFlds">Dataset which contains the values </param>
    ''' <returns>String which has java script functions</returns>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim rowCnt As Integer
        Dim FuncName As String = ""
        Dim dr As DataRow
        Dim clrtoctrl As String, ctrlname As String, ctrlenable As String, ctrlvisible As String, ctrlrohide As String, ctrlrowhide As String, FocusToCtrl As String
        Try
            ' Requires table TBLOMTASK with all seven columns. Rows with an empty CTLID are
            ' skipped; flags are lower-cased while CTLID and FOCUSTOCTRL keep their case. Example
            ' line: FnTaskGroupsProp('txtAmt','y','n','','','').
            For rowCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dr = dsFlds.Tables("TBLOMTASK").Rows(rowCnt)
                ctrlname = ""
                ctrlname = Trim(FnChkDBNull(dr("CTLID"), "String"))
                ctrlenable = LCase(Trim(FnChkDBNull(dr("ENABLE"), "String")))
                ctrlvisible = LCase(Trim(FnChkDBNull(dr("VISIBLE"), "String")))
                ctrlrohide = LCase(Trim(FnChkDBNull(dr("READONLY"), "String")))
                ctrlrowhide = LCase(Trim(FnChkDBNull(dr("ROWHIDE"), "String")))
                clrtoctrl = LCase(Trim(FnChkDBNull(dr("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(dr("FOCUSTOCTRL"), "String"))
                If ctrlname <> "" Then
                    FuncName = FuncName & "FnTaskGroupsProp('" & ctrlname & "','" & ctrlenable & "','" & _
                                        ctrlvisible & "','" & ctrlrohide & "','" & ctrlrowhide & "','" _
                                        & clrtoctrl & "')" & vbCrLf
                    ' Each row with a focus target overwrites the previous one, so the last
                    ' non-empty one wins.
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                dr = Nothing
            Next
            Return FuncName
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    '''  This Function is used to get the OMTaskGroup function with parameter 
    '''  and it is stored in the viewstate variable. if no javascript function, 
    '''  then viewstate is initialized to nothing
    ''' </summary>
    ''' <param name="dsFlds"></param>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        ' Both branches store the script; the second argument is True when "OMTask" is already
        ' registered. An empty script leaves ViewState("OMTaskGroup") as it was.
        Dim FuncName As String
        Try
            FuncName = FnOMTaskGroupsProp(dsFlds)
            If FuncName <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = FuncName
                    ProcRegStartOMTask(FuncName, False)
                Else
                    ViewState("OMTaskGroup") = FuncName
                    ProcRegStartOMTask(FuncName, True)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Modified to assign the captions based on the controls and also
    ''' it returns the assigned caption value 
    ''' when the resource values are not available in controls
    ''' </summary>
    ''' <param name="xmlDoc"></param>
    ''' <param name="strCaptn"></param>
    ''' <param name="StrName"></param>
    ''' <param name="ResValue"></param>
    ''' <returns></returns>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnReplace As Boolean
        Dim XNList As XmlNodeList
        Dim XNod As XmlNode
        Dim FindNodes As String
        Try
            'This Function Assign the Captions from Resource Value while the Options may to replaced by the captions
            ' We are checking the Page Controls with particular ReSource Key Value Checkin
            blnReplace = False
            ' For strings, Nothing equals "", so an empty resource value is skipped too.
            If ResValue <> Nothing Then
                ' StrName is placed inside single quotes in the XPath.
                FindNodes = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                XNod = xmlDoc.SelectSingleNode(FindNodes)
                If Not IsNothing(XNod) Then
                    XNList = XNod.ParentNode.SelectNodes("PageCtlCaption")
                    If XNList.Count > 0 Then
                        ' Only the first caption node is changed, and xmlDoc is modified in place;
                        ' ResValue is returned only when that happens.
                        XNList.Item(0).InnerText = ResValue
                        blnReplace = True
                    End If
                End If
            End If
            If blnReplace Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' assign session value from OM
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        ' evOMSessionValue has the form "name|value,name|value"; "CUR|USD,BR|01" sets
        ' Session("CUR") to "USD" and Session("BR") to "01". Empty entries and empty names are
        ' skipped, extra "|" parts are ignored, and an entry without "|" throws.
        Dim SesVal() As String
        Dim loop1, ArraySize As Integer

        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                SesVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                ArraySize = SesVal.Length - 1
                For loop1 = 0 To ArraySize
                    If SesVal(loop1) <> "" Then
                        Dim sessioname(2) As String
                        sessioname = FnSplit(SesVal(loop1), "|")
                        If sessioname.Length > 1 AndAlso sessioname(0) <> "" Then
                            Session(sessioname(0)) = sessioname(1)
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


    Private Function FnCtlSpecTasks(ByVal CtlID As String)

        Try
            Select Case CtlID
                Case ""

            End Select
        Catch ex As Exception
            Throw
        End Try

    End Function

    'Block for Detecting Modifications
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Dim StrTemp() As String
        Try
            If IsFrmErrMsg = False Then
                If Me.HdnDynTlBrChange.Value <> "" Then
                    StrTemp = Split(Me.HdnDynTlBrChange.Value, "#")
                    If StrTemp(0) <> Me.ToolTxt.Value Then
                        Me.ViewState("DynTlBar") = Me.HdnDynTlBrChange.Value
                        Me.HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' A missing ViewState entry compares equal to "", so nothing is restored.
                If Me.ViewState("DynTlBar") <> "" Then
                    StrTemp = Split(Me.ViewState("DynTlBar"), "#")
                    If StrTemp(0) = Me.ToolTxt.Value Then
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
    '''  This Function is used to Retrieve Key Field Value From Session
    ''' </summary>
    ''' <param name="KeyWords">Session name seperated by comma seperator</param>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        ' KeyWords is split by StrSeperator: part 2 is the function code and part 3 the task id.
        Dim loop1, ArraySize As Integer
        Dim FunCode As String
        Try
            Dim VarArr() As String = Split(KeyWords, StrSeperator)
            ArraySize = VarArr.Length - 1
            For loop1 = 3 To ArraySize
                Select Case loop1
                    Case 3
                        ' The cast requires TXTTaskId to be a TextBox at run time.
                        TXTTaskId.Text = VarArr(3).ToString()
                End Select
            Next

            'Auth or Unauth records
            If VarArr.Length > 2 Then
                FunCode = VarArr(2)
                Select Case FunCode
                    ' Code "C" runs the "M" action while ToolTxt keeps "C".
                    Case "C"
                        ToolTxt.Value = VarArr(2)
                        FnToolbarActions("M", True)
                    Case ""
                        '" is for new add when user Pressed Add
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        'When other Action we must execute the command itself from the child Page
                        'when User Pressed query/modify/Delete...
                        ToolTxt.Value = VarArr(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts only ToolTxt is set; no toolbar action runs.
                ToolTxt.Value = "Z" ''Default add Page
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
