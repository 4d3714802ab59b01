Imports System.Xml
Imports System.IO
Imports System.Web.UI.WebControls
Namespace WELNONO
    Partial Public Class UL_BrTaskPrmLink_View
        Inherits System.Web.UI.Page

        'To rettrieve values from form variables
        Function FnRtnColValue(ByVal ItemName As String) As String
            ' Looks up the submitted form variable whose NAME equals ItemName and returns its
            ' INNERTEXT. The first match wins, and the result is an empty string when ColnEntVar
            ' is Nothing or no entry matches.
            Try

                FnRtnColValue = ""
                If Not ColnEntVar Is Nothing Then
                    For IntCount As Integer = 0 To UBound(ColnEntVar)
                        If ColnEntVar(IntCount).Item("NAME") = ItemName Then
                            FnRtnColValue = ColnEntVar(IntCount).Item("INNERTEXT")
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                Throw
            End Try
        End Function

        'To find the message type
        Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
            ' Returns True only when the ERRMSG root has at least one direct child named MsgType.
            ' Otherwise the function ends without a Return and yields the Boolean default, False.
            ' A document without an ERRMSG element leaves xmlNdListWarn as Nothing, so the count
            ' lookup throws and the exception is rethrown.
            Try
                'Finds whether any message of the given type is present
                Dim XDoc As XmlDocument
                Dim xmlNdListWarn As XmlNode
                Dim IntNodeCnt As Integer
                XDoc = New XmlDocument
                XDoc.LoadXml(StrXML)
                xmlNdListWarn = XDoc.SelectSingleNode("ERRMSG")
                IntNodeCnt = xmlNdListWarn.SelectNodes(MsgType).Count
                If IntNodeCnt > 0 Then
                    Return True
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
            ' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts from ERRMSG/MSGBOXSET into the three
            ' ByRef arguments. All three child elements must be present, or reading InnerText
            ' throws.
            Try
                Dim XNode As XmlElement
                XNode = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
                StrBtnType = XNode.Item("BTNTYPE").InnerText
                StrDefFocus = XNode.Item("DEFFOCUS").InnerText
                StrDefEvent = XNode.Item("DEFEVENT").InnerText
                XNode = Nothing

            Catch ex As Exception
                Throw
            End Try
        End Function
        'Check the type of msg box 
        'M-manditary,C-Confirmation,U-uniquness check,V-Validation,D-Delete Records,G-Error message to decide wheather focus has to move
        'Procedure to show messages in screen
        Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False) As Object
            ' Reads StrRtnErrMsg (the page's current ERRMSG XML), picks the dialog buttons, and
            ' registers a startup script that shows the message.
            Dim StrAlert As String
            Dim StrScrType As String
            Try
                Dim XDoc As XmlDocument
                Dim xmlNdListWarn As XmlNode
                XDoc = New XmlDocument
                XDoc.LoadXml(StrRtnErrMsg)
                xmlNdListWarn = XDoc.SelectSingleNode("ERRMSG")
                Dim BtnType As String
                Dim DefFocus As String
                Dim DefEvent As String
                ' Explicit MSGBOXSET settings in the message take priority. Only when they are
                ' absent are the button type, default event and focus derived from the Action
                ' code.
                If xmlNdListWarn.SelectNodes("MSGBOXSET").Count > 0 Then
                    FnMsgBoxSettings(XDoc, BtnType, DefEvent, DefFocus) 'To retrieve buttontype,deffocus & defevents
                Else
                    Select Case Action
                        ' Every one of these action codes gets a single OK button. An Action that
                        ' matches neither Case list leaves BtnType, DefEvent and DefFocus
                        ' unassigned.
                        Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z" '"D","N - new","M- Modify"
                            BtnType = "ok"
                            DefEvent = "ok"
                            DefFocus = "ok"

                        Case "C", "A"   'C-continuous, A-NEXT ID
                            Dim blnHasBRException As Boolean
                            'HasBRException --> the flag determines whether there is Business Rule Exceptions assigned into the messages or not
                            blnHasBRException = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                            If blnHasBRException = True Then
                                'This code is added for showing YesNO condition for BR Exceptions msg
                                StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                                BtnType = "yesno"
                                DefEvent = "yes"
                                DefFocus = "no"
                            Else
                                BtnType = "ok"
                                DefEvent = "ok"
                                DefFocus = "ok"
                            End If
                    End Select
                End If

                ' An "E" action whose message has an empty MSGVALUE shows no dialog. Instead the
                ' form values are reloaded, and no script is registered and nothing is saved to
                ' ViewState on this path.
                If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                    'When no msg is returned for Action 'E' while clicked dynamic toolbar button, retrieve form values from dataset
                    FnRetriveFromDs()
                Else
                    Dim ScriptQurStr As String
                    ' Each value is JavaScript-string-encoded before it is placed inside single
                    ' quotes, so quotes or line breaks in the message XML cannot end the string
                    ' literal early.
                    ScriptQurStr = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(BtnType) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(DefEvent) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(DefFocus) & "');"
                    ' VB's And evaluates both operands, so the message XML is parsed for PROCESS
                    ' entries even when AfterTbAction is False.
                    If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                        ' The screen type comes from ViewState("ScrType") when set. Otherwise it
                        ' falls back to "Y" when the page has a child page and "N" when it does
                        ' not; the same rule is repeated in the validation branch.
                        If Not ViewState("ScrType") = Nothing Then
                            StrScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                StrScrType = "Y"
                            Else
                                StrScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrType)
                        ' After a toolbar action that produced a PROCESS message, the client is
                        ' told to run its after-toolbar handling for this screen type.
                        ScriptQurStr = ScriptQurStr & "FnAfterTBaction('" & Trim(StrScrType) & "');"
                    ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        'Assigning the rollback state for toolbar if there is a validation
                        ToolTxt.Value = ViewState("PreTBAction")
                        'assing name for exist\new mode
                        If Not ViewState("ScrType") = Nothing Then
                            StrScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                StrScrType = "Y"
                            Else
                                StrScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrType)
                        ' The toolbar is rebuilt and its buttons switched for the screen type.
                        ' This matches ToolTxt, which was just rolled back to the toolbar state
                        ' saved before the action.
                        ScriptQurStr = ScriptQurStr & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                    End If
                    ScriptQurStr = ScriptQurStr & "</SCRIPT>"
                    ' Registering under the fixed key "ErrorMsg" means only the first registration
                    ' in a request is emitted.
                    RegisterStartupScript("ErrorMsg", ScriptQurStr)
                    ' The final message, including any appended question, is kept in ViewState so
                    ' it is available on the next postback.
                    ViewState("StrRtnErrMsg") = StrRtnErrMsg
                End If

            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Replaces the inner XML of the first TagName element, found anywhere in the document,
        ''' with the current MSGVALUE content followed by value. It returns the whole serialized
        ''' document, and XMLStr itself is not changed.
        ''' </summary>
        Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
            Dim tmpXMLDoc As XmlDocument
            Dim Element As XmlElement
            Try
                tmpXMLDoc = New XmlDocument
                tmpXMLDoc.LoadXml(XMLStr)
                Element = CType(tmpXMLDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
                ' InnerXml is assigned, so value is parsed as markup: an unmatched "<" or "&" in
                ' it makes the assignment throw.
                Element.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
                Return tmpXMLDoc.InnerXml

            Catch ex As Exception
                Throw
            End Try
        End Function

        'Procedure to get values for form variables
        Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
            ' Returns the inner XML of the first TagName element anywhere in Str, so nested markup
            ' is returned as-is, or an empty string when no such element exists. Str must be
            ' well-formed XML, or LoadXml throws.
            Dim tmpXMLDoc As XmlDocument
            Dim ErrNode As XmlNodeList
            Try
                tmpXMLDoc = New XmlDocument
                tmpXMLDoc.LoadXml(Str)
                ErrNode = tmpXMLDoc.GetElementsByTagName(TagName)
                If ErrNode.Count > 0 Then
                    FnGetTagValue = CType(ErrNode(0), XmlElement).InnerXml
                Else
                    FnGetTagValue = ""
                End If
            Catch ex As Exception
                Throw
            End Try

        End Function

        'Procedure to split header values
        Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
            ' Returns the 1-based segment of a "|"-separated value. For example, "M1|S2|P3|R4"
            ' with 2 gives "S2", while "A|B" with 3 gives "". An empty Value splits into a single
            ' empty segment, so position 1 returns "".
            Try
                Dim StrSplit(4) As String
                StrSplit = Split(Value, "|")
                If StrSplit.Length >= ForMenuOrScreenOrPathOrRights Then
                    FnRetPageHdnVal = StrSplit(ForMenuOrScreenOrPathOrRights - 1)
                Else
                    FnRetPageHdnVal = ""
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        'Check whether record is available in unauthorized state
        Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
            Try
                ' Delegates to objUIFunctions, passing the UNQID session value together with the
                ' screen id and key fields.
                Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function FnInitScrSessions()
            ' Rebuilds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part is taken from the query
            ' string when it is present; otherwise the same position is kept from the previous
            ' hidden value, so the values survive postbacks that carry no query string.
            Try
                Dim StrTemp As String
                ' The old value is captured first because the hidden field is overwritten segment
                ' by segment below.
                StrTemp = HdnPageQryStrVal.Value
                If Not Request.QueryString("MID") = "" Then
                    HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
                Else
                    HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTemp, 1) & "|"
                End If
                If Not Request.QueryString("SCR") = "" Then
                    HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
                Else
                    HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 2) & "|"
                End If
                If Not Request.QueryString("MPT") = "" Then
                    HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
                Else
                    HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 3) & "|"
                End If
                If Not Request.QueryString("ACR") = "" Then
                    HdnPageQryStrVal.Value += Request.QueryString("ACR")
                Else
                    HdnPageQryStrVal.Value += FnRetPageHdnVal(StrTemp, 4)
                End If
                ' The fourth (ACR) segment is copied into HdnStrTag only when it is non-empty, so
                ' an empty segment leaves the previous tag in place.
                If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                    HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Ctrl is late-bound and must expose Checked. A checked control gives "Y" and anything
        ''' else gives "N", the same flags FnSetBlnValue reads.
        ''' </summary>
        Private Function FnRtnBlnValue(ByVal Ctrl) As String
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

        'To set boolean value
        Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
            Try
                ' Only "Y" checks the control. Any other value, including empty, unchecks it.
                If CtrlValue = "Y" Then
                    Ctrl.Checked = True
                Else
                    Ctrl.Checked = False
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        Function FnChkDBNull(ByVal strValue, ByVal StrType)
            Dim strReturnVal
            Try
                ' DBNull is turned into "" for String and 0 for the listed numeric types. Values
                ' of other types are passed on unchanged.
                Select Case UCase(Trim(StrType))
                    Case UCase("String")
                        If IsDBNull(strValue) Then strValue = ""
                    Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                        If IsDBNull(strValue) Then strValue = 0
                End Select

                ' All CR/LF characters are stripped and the result is trimmed. For example, "  ab"
                ' & vbCrLf & "cd " becomes "abcd", and a numeric DBNull comes back as "0".
                strValue = Replace(strValue, vbCrLf, "")
                strValue = Replace(strValue, vbCr, "")
                strValue = Replace(strValue, vbLf, "")

                Return Trim(strValue)
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function FnVerifyChildPage()
            Try
                ' A missing CHILD parameter means a top-level page, and "YES"/"NO" set the flag
                ' explicitly. Any other value leaves IsChildPage as it was, and the result is
                ' stored in ViewState either way.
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

        'Get the action for current loaded page when closing the child page
        Private Function FnGetItAction()
            Try
                Dim StrKeyForCallAction As String
                ' The session keys are prefixed with the screen segment (position 2) of the page
                ' header value, so each screen reads only its own entries.
                StrKeyForCallAction = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not Session(StrKeyForCallAction & "PrntTlBarAXN") Is Nothing Then
                    ' Only when both the parent toolbar action and the CALLED entry exist is the
                    ' action written to evOprtnTag and the key field values restored from the
                    ' session.
                    If Not Session(StrKeyForCallAction & "CALLED") Is Nothing Then
                        'This block of code is moved from Js file of ComBuild (Clickoknobutinchild) script file.
                        FnChangeColValues("evOprtnTag", Session(StrKeyForCallAction & "PrntTlBarAXN"), False)
                        ProcRetKeyFldValFrmSes(Session(StrKeyForCallAction & "CALLED"))
                    End If
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        'Remove the TaskGroups Property List formation from The UL File To Comman Function in prototype
        Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
            Dim i As Integer
            Dim strOMTaskGroup As String
            Dim StrCtlID As String
            Dim strFocusTo As String

            Try
                ' Each TBLOMTASK row with a non-empty CTLID adds one client call line,
                ' FnTaskGroupsProp('id','enable','visible','readonly','rowhide','clear'), with the
                ' flags trimmed and lower-cased. For example, CTLID "TxtA" with ENABLE "Y" and
                ' VISIBLE "N" gives FnTaskGroupsProp('TxtA','y','n',...).
                For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                    With dsFlds.Tables("TBLOMTASK").Rows(i)
                        StrCtlID = ""
                        StrCtlID = Trim(FnChkDBNull(.Item("CTLID"), "String"))
                        Dim strEnable As String
                        Dim strVisible As String
                        Dim strReadOnly As String
                        Dim StrRowHide As String
                        Dim strClearCtrl As String
                        strEnable = LCase(Trim(FnChkDBNull(.Item("ENABLE"), "String")))
                        strVisible = LCase(Trim(FnChkDBNull(.Item("VISIBLE"), "String")))
                        strReadOnly = LCase(Trim(FnChkDBNull(.Item("READONLY"), "String")))
                        StrRowHide = LCase(Trim(FnChkDBNull(.Item("ROWHIDE"), "String")))
                        strClearCtrl = LCase(Trim(FnChkDBNull(.Item("CLEARCTL"), "String")))
                        strFocusTo = Trim(FnChkDBNull(.Item("FOCUSTOCTRL"), "String"))

                        If StrCtlID <> "" Then
                            strOMTaskGroup = strOMTaskGroup & "FnTaskGroupsProp(" & "'" & StrCtlID & "'" & "," & "'" & strEnable & "'" & "," & "'" & strVisible & "'" & "," & "'" & strReadOnly & "'" & "," & "'" & StrRowHide & "'" & "," & "'" & strClearCtrl & "'" & ")" & vbCrLf
                            ' A row may name a control to receive focus. When several rows do,
                            ' SetFocus is called for each one and ViewState keeps the last name.
                            If strFocusTo <> "" Then
                                ViewState("FocusToCtrl") = strFocusTo
                                SetFocus(strFocusTo)
                            End If
                        End If
                    End With
                Next
                ' When no row has a CTLID, the string was never assigned and Nothing is returned;
                ' the caller compares it with "" and skips it.
                Return strOMTaskGroup
            Catch ex As System.Exception
                Throw
            End Try
        End Function

        'Get the property list 
        Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
            Dim strOMTaskGroup As String
            Try
                ' The generated script is stored in ViewState and handed to ProcRegStartOMTask.
                ' The second argument is True when an "OMTask" startup script is already
                ' registered in this request.
                strOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
                If strOMTaskGroup <> "" Then
                    If Not IsStartupScriptRegistered("OMTask") Then
                        ViewState("OMTaskGroup") = strOMTaskGroup
                        ProcRegStartOMTask(strOMTaskGroup, False)
                    Else
                        ViewState("OMTaskGroup") = strOMTaskGroup
                        ProcRegStartOMTask(strOMTaskGroup, True)
                    End If

                End If
            Catch ex As System.Exception
                Throw
            End Try
        End Function

        Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
            Dim xmlCltList As XmlNodeList
            Dim xmlCltCaptn As XmlNodeList
            Dim xmlCltMainNode As XmlNode
            Dim IsAssigned As Boolean
            Dim StrQry As String

            Try
                'Fetch label     
                IsAssigned = False
                ' In VB string comparison, Nothing equals "", so an empty ResValue also skips the
                ' update and the original caption is returned.
                If ResValue <> Nothing Then
                    ' Finds the DETAIL/Table row whose PageCtlName equals StrName and overwrites
                    ' the text of its first PageCtlCaption in xmlDoc. The return value tells the
                    ' caller which caption ended up being used.
                    StrQry = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                    xmlCltMainNode = xmlDoc.SelectSingleNode(StrQry)
                    If Not IsNothing(xmlCltMainNode) Then
                        xmlCltList = xmlCltMainNode.ParentNode.SelectNodes("PageCtlCaption")
                        If xmlCltList.Count > 0 Then
                            xmlCltList.Item(0).InnerText = ResValue
                            IsAssigned = True
                        End If
                    End If
                End If

                If IsAssigned Then
                    Return ResValue
                Else
                    Return strCaptn
                End If
            Catch ex As System.Exception
                Throw
            End Try

        End Function

        Private Function FnAssgnSessValFrmOM()
            Dim IntCount As Integer
            Dim StrSsnVal() As String
            Dim IntCnt As Integer
            Dim StrTmpSsnVal() As String

            Try
                ' evOMSessionValue holds comma-separated "key|value" pairs. For example,
                ' "K1|V1,K2|V2" sets Session("K1")="V1" and Session("K2")="V2".
                If FnRtnColValue("evOMSessionValue") <> "" Then
                    'Assign values to session
                    StrSsnVal = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                    For IntCount = 0 To StrSsnVal.Length - 1
                        If StrSsnVal(IntCount) <> "" Then
                            ' The ReDim is replaced at once by the split result. A pair with no
                            ' "|" or an empty key is skipped, and segments after the second are
                            ' ignored.
                            ReDim StrTmpSsnVal(2)
                            StrTmpSsnVal = FnSplit(StrSsnVal(IntCount), "|")
                            If StrTmpSsnVal.Length > 1 AndAlso StrTmpSsnVal(0) <> "" Then Session(StrTmpSsnVal(0)) = StrTmpSsnVal(1)
                        End If
                    Next
                End If
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
            Try
                ' Wraps VB Split. Callers index the returned array, so a value without the
                ' splitter gives a single-element array.
                Return Split(Value, Splitter)
            Catch ex As Exception
                Throw

            End Try
        End Function

        'Call the procedure to load combodropdown
        Private Function FnCtlSpecTasks(ByVal CtlID As String)
            Try
                'To load Combo dropdown
                Select Case CtlID
                    Case "CBOExecTime"
                        FnFillcombo(CBOExecTime, "FREQ")
                End Select
            Catch ex As Exception
                Throw
            End Try
        End Function

        Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
            Dim StrDynTlBrChange() As String
            Try
                ' On a normal postback, a pending "#"-separated toolbar change whose first segment
                ' differs from the current ToolTxt is moved into ViewState and the hidden field is
                ' cleared.
                If IsFrmErrMsg = False Then
                    If HdnDynTlBrChange.Value <> "" Then
                        StrDynTlBrChange = Split(HdnDynTlBrChange.Value, "#")
                        If Not StrDynTlBrChange(0) = ToolTxt.Value Then
                            ViewState("DynTlBar") = HdnDynTlBrChange.Value
                            HdnDynTlBrChange.Value = ""
                        End If
                    End If
                Else
                    ' After an error message, a saved change whose first segment still matches
                    ' ToolTxt means the same record is current. The change is put back into the
                    ' hidden field and the saved copy is cleared, reversing the step above.
                    If ViewState("DynTlBar") <> "" Then 'To check whether the context is shifted to other record
                        StrDynTlBrChange = Split(ViewState("DynTlBar"), "#")
                        If StrDynTlBrChange(0) = ToolTxt.Value Then 'If the record is just modified previously
                            HdnDynTlBrChange.Value = ViewState("DynTlBar")
                            ViewState("DynTlBar") = ""
                        End If
                    End If
                End If

            Catch ex As Exception
                Throw
            End Try
        End Function

        'Procedure to fill combos
        Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
            Dim StrOMRec As DataSet
            Dim DTbl As DataTable
            Dim i As Integer
            Dim TmpSelectItem As String = "<Select>"
            Dim TmpSelectValue As String = ""
            Dim TmpCntCnt As Integer
            Try
                ' Before the list is requested, evDateTime is stamped with the current date in the
                ' application's date format, followed by two spaces and the time of day.
                FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
                ' The request XML is built from the form variables, dsFlds and StrErrMsg. objOMan
                ' returns the list for strPurpose as XML, which is converted to a DataSet.
                StrOMRec = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)))
                ' The current selection is remembered before the items are cleared so it can be
                ' restored after the reload.
                If Not IsNothing(ctrlName.SelectedItem) Then
                    TmpSelectItem = ctrlName.SelectedItem.Text
                    TmpSelectValue = ctrlName.SelectedItem.Value
                End If
                ctrlName.Items.Clear()
                ' The "<Select>" placeholder with an empty value is always the first item.
                ctrlName.Items.Add(New ListItem("<Select>", ""))
                If StrOMRec.Tables.Count > 0 Then
                    DTbl = StrOMRec.Tables(0)
                    If DTbl.Rows.Count > 0 Then
                        For i = 0 To DTbl.Rows.Count - 1
                            ' With two or more columns, column 0 is the display text and column 1
                            ' the value. A single column supplies both.
                            If DTbl.Columns.Count > 1 Then
                                ctrlName.Items.Add(New ListItem(DTbl.Rows(i)(0), DTbl.Rows(i)(1)))
                            Else
                                ctrlName.Items.Add(New ListItem(DTbl.Rows(i)(0), DTbl.Rows(i)(0)))
                            End If
                        Next
                    End If
                    DTbl = Nothing
                End If
                ' The previous value is reselected only if it is still in the new list. For
                ' example, a prior value "D" stays selected when "D" is returned again; otherwise
                ' no item is explicitly selected.
                Dim TmpFoundItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(TmpSelectValue, "String"))
                If Not TmpFoundItem Is Nothing Then TmpFoundItem.Selected = True
            Catch ex As Exception
                Throw
            End Try
        End Function

    End Class
End Namespace
