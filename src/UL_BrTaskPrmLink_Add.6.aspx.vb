Imports WELNONO.Global_asax
Imports WELNONOFRW.FRW
Imports WELNONO
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTSelector
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Xml
Imports WELNONOFRW.FRW.TTDataAccess
Imports WELNONO.FAS.OM

Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports FAS

Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_Add
    Inherits System.Web.UI.Page

    'Class Level Variables

    Public Function FnRtnColValue(ByVal ItemName As String) As String
        'Purpose           :     This function returns value of the column value 
        'Parameters        :     ItemName as String
        'Returns           :     Column's value
        'Created On        :     14-July-2005 

        '-------------------------------------------------------------------------
        'MODIFICATION HISTORY
        'DATE      BY      REM
        '-------------------------------------------------------------------------
        Try
            ' The result starts as an empty string, so a missing collection or a name that matches
            ' no entry both give "".
            FnRtnColValue = ""
            If ColnEntVar Is Nothing = False Then
                ' This is a linear search from index 0 up to UBound. The first entry whose NAME
                ' equals ItemName wins, and its INNERTEXT is returned; later entries with the same
                ' NAME are never read.
                For J As Integer = 0 To UBound(ColnEntVar) 'The value of each Column has been retreived here 
                    If ColnEntVar(J).Item("NAME") = ItemName Then
                        FnRtnColValue = CStr(ColnEntVar(J).Item("INNERTEXT"))
                        Exit For
                    End If
                Next
            End If
        Catch
            ' The bare Throw rethrows the caught exception unchanged. As in every other method
            ' here, errors are not handled locally and reach the caller.
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns True when the ERRMSG element at the top of StrXML has at least one child element
    ''' named MsgType. Otherwise the function result keeps its default of False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim XDoc As XmlDocument
        Dim node As XmlNode
        Dim mi As Integer

        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrXML)
            ' SelectSingleNode("ERRMSG") matches only the document's root element. If the root has
            ' another name, node is Nothing and the next line throws.
            node = XDoc.SelectSingleNode("ERRMSG")
            ' MsgType is used as a relative XPath, so only direct children of ERRMSG are counted.
            ' Callers pass upper-cased names such as BREXCEPTIONS, PROCESS and VALIDATIONS.
            mi = node.SelectNodes(MsgType).Count
            If mi > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments, in that parameter order. Any missing child element makes Item return Nothing, and
    ''' reading InnerText on it throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Dim node As XmlElement
        Try
            node = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = node.Item("BTNTYPE").InnerText
            StrDefFocus = node.Item("DEFFOCUS").InnerText
            StrDefEvent = node.Item("DEFEVENT").InnerText
            node = Nothing
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Turns the message XML held in StrRtnErrMsg into a client startup script. The script calls
    ''' FnDispMsg with the button type, default event and focus. It may then add a toolbar follow-up
    ''' step, and it saves the message in ViewState.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim node As XmlNode
        Dim scriptstring As String
        Dim StrBtnType, DefFocus, StrDefEvent As String
        Dim resource, strValueToTb As String
        Dim XDoc As XmlDocument
        Dim blnRetVal As Boolean

        Try
            XDoc = New XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            node = XDoc.SelectSingleNode("ERRMSG")
            ' Button settings stored in the message itself take precedence over the defaults
            ' chosen from Action below.
            If node.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefEvent, DefFocus)

            Else

                ' For any Action not listed in either Case, the three button strings stay
                ' unassigned and are passed to the script as they are.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"

                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        DefFocus = "ok"

                    Case "C", "A"
                        ' For "C" and "A", a BREXCEPTIONS child turns the dialog into a yes/no
                        ' question. Without one, it stays a plain ok box.
                        blnRetVal = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If blnRetVal = True Then
                            ' FnSetTagValue appends the question to the existing MSGVALUE text.
                            ' For example, "Rule failed." becomes "Rule failed. Do You Want to
                            ' Continue? ".
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            DefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            DefFocus = "ok"
                        End If
                End Select
            End If
            ' An "E" action whose MSGVALUE is empty shows no dialog. The page reloads through
            ' FnRetriveFromDs and the method exits before any script is registered or ViewState is
            ' updated.
            If Action = "E" And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then FnRetriveFromDs() : Exit Function

            ' Every value is passed through JavaScriptStringEncode so that quotes or line breaks
            ' in the message cannot end the single-quoted JavaScript literals early. The SCRIPT
            ' tag is left open for the optional calls appended below.
            strValueToTb = "<SCRIPT language='javascript'>FnDispMsg('" & System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & System.Web.HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & System.Web.HttpUtility.JavaScriptStringEncode(StrDefEvent) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(DefFocus) & "');"

            ' The PROCESS branch is taken only when the caller asked for it and the message
            ' contains PROCESS entries. Otherwise a VALIDATIONS entry may still trigger the
            ' toolbar rebuild in the Else part.
            If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                ' A screen type saved in ViewState wins over the child-page flag. Without it, the
                ' type is "Y" for a page with child pages and "N" otherwise.
                If ViewState("ScrType") <> Nothing Then
                    resource = CType(ViewState("ScrType"), String)
                Else
                    If blnHasChildPage = True Then
                        resource = "Y"
                    Else
                        resource = "N"
                    End If
                End If
                HdnScrType.Value = Trim(resource)
                strValueToTb = strValueToTb & "FnAfterTBaction('" & System.Web.HttpUtility.JavaScriptStringEncode(Trim(resource)) & "');"
            Else
                If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    ' On a validation message, the toolbar action is rolled back to the value
                    ' saved before the action was attempted. The client toolbar is then rebuilt
                    ' for the same screen type.
                    ToolTxt.Value = CType(ViewState("PreTBAction"), String)
                    If ViewState("ScrType") <> Nothing Then
                        resource = CType(ViewState("ScrType"), String)
                    Else
                        If blnHasChildPage = True Then
                            resource = "Y"
                        Else
                            resource = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(resource)
                    strValueToTb = strValueToTb & "objTB.Build('" & System.Web.HttpUtility.JavaScriptStringEncode(Trim(resource)) & "');objTB.fnChangeTBBtn('" & System.Web.HttpUtility.JavaScriptStringEncode(Trim(resource)) & "');"
                End If
            End If
            strValueToTb = strValueToTb & "</SCRIPT>"

            ' The key "ErrorMsg" is fixed, so only the first script registered under it during a
            ' request is rendered.
            RegisterStartupScript("ErrorMsg", strValueToTb)
            ' Keeping the final message, including any appended question, lets a later postback
            ' read what the user answered.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Loads XMLStr, replaces the content of the first element named TagName, and returns the whole
    ''' document serialized again.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim xmlDoc As XmlDocument
        Dim elm1 As XmlElement
        Try
            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(XMLStr)
            elm1 = CType(xmlDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            ' The new content is always the current MSGVALUE content followed by value, whatever
            ' TagName is. Because InnerXml is set, value is parsed as markup rather than plain
            ' text.
            elm1.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Searches the whole document, at any depth, for elements named TagName. It returns the
    ''' InnerXml of the first one, or "" if there are none, so markup and escaped characters come
    ''' back as they are stored.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim xmlDoc As XmlDocument
        Dim NodeLst As XmlNodeList
        Try
            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(Str)
            NodeLst = xmlDoc.GetElementsByTagName(TagName)
            If NodeLst.Count > 0 Then
                FnGetTagValue = NodeLst.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
    'Function for retriving information from HiddenControl- HdnPageQryStrVal

    'Forms  Menu,form or ScalarFn name(in which the page came,)
    '       ParentFormName(in which the page came,)
    '       CalledfromFormTaskBar(CLASSNAME)
    '       OperationType(Query String MID)
    '       Rights(Query String ACR) 

    '**Note+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ' Purpose:Retrives the information from HiddenControl

    ' Ex Menu|^Frm|^Oper|^Rights
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String

        Try
            ' The hidden value has the form MID|SCR|MPT|ACR, and the requested part is numbered
            ' from 1.
            Dim PageQstring(4) As String
            PageQstring = Split(Value, "|")

            ' A part beyond the end gives "". For example, "M1|S1" with part 2 gives "S1" and with
            ' part 4 gives "". An empty Value splits into one empty part, so any part number gives
            ' "".
            If PageQstring.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = PageQstring(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' The lookup is scoped by the UNQID value from the session together with the screen id
            ' and key fields.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when it
    ''' is present and non-empty, and otherwise is carried over from the hidden field's previous
    ''' value, so the context survives postbacks that lack the query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim PrevPageVal As String
            PrevPageVal = HdnPageQryStrVal.Value
            ' The old value is read once, before the field is overwritten, because every fallback
            ' below parses PrevPageVal rather than the field being rebuilt.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(PrevPageVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PrevPageVal, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PrevPageVal, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PrevPageVal, 4)
            End If
            ' The rights part, the fourth segment, is copied to HdnStrTag only when it is
            ' non-empty. An empty rights value leaves the earlier HdnStrTag untouched.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late bound, so any object with a Checked property works. Checked gives "Y" and
    ''' unchecked gives "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String

        Try
            If Ctrl.Checked = True Then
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
            ' Only the exact string "Y" checks the control. "y", "", "N" or any other value clears
            ' it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
    'Get data from the DataBase and if its value null then assign 
    'This function used to get value from dataBase and if the value is DBNUll then assign the blank values
    ' Type of the value
    Function FnChkDBNull(ByVal strValue, ByVal StrType) As Object
        ' DateOF                 :        02 September,Tuesday,2003
        ' PURPOSE                 :        To Get Field value and Value Strig from XML and compare
        '                                 the field value in ValueString according to its sequence number
        ' PARAMETERS             :        ByVal strValue as String as string to be converted to the DAte format
        ' ReturnValue ByVal StrType ref string
        'MOdification   Date and purpose

        Try
            ' The type name is trimmed and compared without regard to case, so "string", " String
            ' " and "STRING" all match.
            Select Case UCase(Trim(CType(StrType, String)))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    ' A numeric DBNull becomes 0, which is returned below as the string "0".
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            ' All CR and LF characters are removed and the value is trimmed. For example, " Abc" &
            ' vbCrLf & " " comes back as "Abc".
            strValue = Replace(CType(strValue, String), vbCrLf, "")
            strValue = Replace(CType(strValue, String), vbCr, "")
            strValue = Replace(CType(strValue, String), vbLf, "")
            Return Trim(CType(strValue, String))
        Catch
            Throw
        End Try
    End Function

    Private Function FnVerifyChildPage()
        Try
            'Purpose: To Handle the Condition for the Child & Main Pages

            If Request.QueryString("CHILD") Is Nothing Then
                ' A missing CHILD parameter or "NO" clears the flag and "YES" sets it. Any other
                ' value leaves IsChildPage as it was before it is saved.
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
    ''' The session keys are prefixed with the screen part of HdnPageQryStrVal, so each screen reads
    ''' only its own entries.
    ''' </summary>
    Private Function FnGetItAction()
        Dim StrScr, strAct As String

        Try
            StrScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both keys must be present. The parent toolbar action goes into the evOprtnTag
            ' column, and the CALLED value is handed on to restore the key field values.
            If Not Session(StrScr & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScr & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", CStr(Session(StrScr & "PrntTlBarAXN")), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(StrScr & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Builds one FnTaskGroupsProp JavaScript call per TBLOMTASK row, each ending in a CRLF. Rows
    ''' with an empty CTLID are skipped entirely, including their focus setting.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As Data.DataSet) As String


        Dim i As Integer
        Dim StrControlId, StrOMTaskGroup As String
        Dim StrFocusToCtrl As String
        Dim StrEnable, StrVisible, StrReadOnly, StrRowHide, StrClearCtl As String
        Dim drFlds As Data.DataRow
        Try

            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                drFlds = dsFlds.Tables("TBLOMTASK").Rows(i)
                StrControlId = ""
                StrControlId = Trim(CStr(FnChkDBNull(drFlds("CTLID"), "String")))
                ' The flag columns are lower-cased and trimmed, and a DBNull column becomes "", so
                ' the client receives values such as "y" or "n".
                StrEnable = LCase(Trim(CStr(FnChkDBNull(drFlds("ENABLE"), "String"))))
                StrVisible = LCase(Trim(CStr(FnChkDBNull(drFlds("VISIBLE"), "String"))))
                StrReadOnly = LCase(Trim(CStr(FnChkDBNull(drFlds("READONLY"), "String"))))
                StrRowHide = LCase(Trim(CStr(FnChkDBNull(drFlds("ROWHIDE"), "String"))))
                StrClearCtl = LCase(Trim(CStr(FnChkDBNull(drFlds("CLEARCTL"), "String"))))
                StrFocusToCtrl = Trim(CStr(FnChkDBNull(drFlds("FOCUSTOCTRL"), "String")))

                If ((StrControlId <> "")) Then
                    '-------- For Control Name ----------------------
                    StrOMTaskGroup = StrOMTaskGroup & "FnTaskGroupsProp('" & System.Web.HttpUtility.JavaScriptStringEncode(StrControlId) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrEnable) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrVisible) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrReadOnly) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrRowHide) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(StrClearCtl) & "')" & vbCrLf
                    '        '-------- For Focus ------------------------------------------------------------------------------------
                    If ((StrFocusToCtrl <> "")) Then
                        ' If several rows name a focus control, each later row overwrites the
                        ' ViewState entry, so the last such row is the one kept.
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        SetFocus(StrFocusToCtrl)
                    End If
                End If
                drFlds = Nothing
            Next
            ' With no rows, or no row having a CTLID, the string was never assigned. The function
            ' then returns Nothing, which VB compares as equal to "".
            Return StrOMTaskGroup


        Catch
            Throw
        End Try


    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As Data.DataSet)
        Dim StrTempOMTaskGroup As String

        Try

            StrTempOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If StrTempOMTaskGroup <> "" Then
                ' In both branches the script is stored in ViewState. The flag passed on tells
                ' ProcRegStartOMTask whether a startup script with the key "OMTask" is already
                ' registered.
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrTempOMTaskGroup
                    ProcRegStartOMTask(StrTempOMTaskGroup, False)

                Else
                    ViewState("OMTaskGroup") = StrTempOMTaskGroup
                    ProcRegStartOMTask(StrTempOMTaskGroup, True)
                End If

            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses ResValue as the caption of the named control. It writes ResValue into the
    ''' PageCtlCaption of the matching DETAIL/Table row in xmlDoc, changing the caller's document in
    ''' place, and returns ResValue. If no row or caption element matches, it returns strCaptn
    ''' unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim NodeLst As XmlNodeList
        Dim Node As XmlNode
        Dim CaptnFlag As Boolean


        Try
            'In this function the value for PageCtlCaption node is set to Resourcename 
            'which is there in the Table.

            CaptnFlag = False
            ' In VB string comparison Nothing equals "", so an empty ResValue also skips the
            ' update and the original caption is returned.
            If ResValue <> Nothing Then
                Dim strSearch As String
                ' The XPath matches the PageCtlName child of the first Table row whose PageCtlName
                ' equals StrName. The caption is then looked up on that row through ParentNode.
                strSearch = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Node = xmlDoc.SelectSingleNode(strSearch)
                If IsNothing(Node) = False Then
                    NodeLst = Node.ParentNode.SelectNodes("PageCtlCaption")
                    If NodeLst.Count > 0 Then
                        NodeLst.Item(0).InnerText = ResValue
                        CaptnFlag = True
                    End If
                End If
            End If

            If CaptnFlag Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated NAME|VALUE pairs and stores each value in the
    ''' session under its name. For example, "A|1,B|2" sets Session("A")="1" and Session("B")="2".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Dim I As Integer
        Dim strAllPairArr() As String
        Dim strValue() As String
        Try
            If FnRtnColValue("evOMSessionValue") <> "" Then
                strAllPairArr = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For I = 0 To strAllPairArr.Length - 1
                    If strAllPairArr(I) <> "" Then
                        Dim mArrVal(2) As String
                        mArrVal = FnSplit(strAllPairArr(I), "|")
                        ' Empty pairs and pairs with no "|" or an empty name are skipped. Segments
                        ' after the second are ignored, so "K|a|b" stores "a".
                        If mArrVal.Length > 1 AndAlso mArrVal(0) <> "" Then
                            Session(mArrVal(0)) = mArrVal(1)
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
            ' This is a direct wrapper around VB Split, which gives a one-element array for input
            ' that contains no separator.
            FnSplit = Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        'Purpose            :    This  function raised to write all the control specific tasks.
        'Created on         :    13 - Jul  - 2005

        '---------------Modification Log ------------------------'
        'DATE         BY           REM
        '-------------------------------------------------------'
        Try

            ' Only "CBOExecTime" has a task, which reloads that list for the "FREQ" purpose. Any
            ' other control id does nothing.
            Select Case CtlID
                Case "CBOExecTime"
                    FnFillcombo(CBOExecTime, "FREQ")


            End Select
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Moves the pending dynamic-toolbar change between the hidden field and ViewState. Both use
    ''' the form "action#...", and the first segment is compared with the current ToolTxt action.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim strTemp(), strArr() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    strTemp = Split(HdnDynTlBrChange.Value, "#")
                    ' A change whose action differs from the current toolbar action is parked in
                    ' ViewState and cleared from the page. For example, "SAVE#x" with ToolTxt
                    ' "DELETE" is stored.
                    If strTemp(0) <> ToolTxt.Value Then  'record level action
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' After an error message, the parked change is put back only if its action matches
                ' the current toolbar action. The parked copy is then emptied; a Nothing entry
                ' compares as "" and is skipped.
                If ViewState("DynTlBar") <> "" Then
                    strArr = Split(CType(ViewState("DynTlBar"), String), "#")
                    If strArr(0) = ToolTxt.Value Then  'record level action
                        HdnDynTlBrChange.Value = CType(ViewState("DynTlBar"), String)
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reloads the drop-down from the list service for strPurpose while keeping the user's earlier
    ''' choice where possible. The list is always headed by a "&lt;Select&gt;" item whose value is
    ''' empty.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        'This part is affected for Web Service Purposes
        Dim dsListItems As DataSet
        Dim mintRowcount, mintRowCnt As Integer
        Dim strTmpValue As String = "<Select>" 'Selecting hidden value from the XML
        Dim StrValue As String = ""
        Dim dtbls As Data.DataTable
        Dim Lc_Listvalue As String

        Try

            ' The current date and time are written into the evDateTime column before that column
            ' set is serialized into the request below.
            FnChangeColValues("evDateTime", Format(Now.Date, DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsListItems = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "") 'Calling the function which retruns Dataset .The dataset is using for the binding
            ' The selected value is read before Items.Clear, because clearing removes the
            ' selection that is restored at the end.
            If Not IsNothing(ctrlName.SelectedItem) Then
                'Here by default first value is getting selectd
                strTmpValue = ctrlName.SelectedItem.Text
                StrValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsListItems.Tables.Count > 0 Then
                dtbls = dsListItems.Tables(0)

                If dtbls.Rows.Count > 0 Then
                    'Bind the value to Combobox
                    For mintRowCnt = 0 To dtbls.Rows.Count - 1
                        ' With two or more columns, column 0 is the text and column 1 the value.
                        ' With a single column, column 0 serves as both.
                        If dtbls.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(CStr(dtbls.Rows(mintRowCnt)(0)), CStr(dtbls.Rows(mintRowCnt)(1))))
                        Else
                            ctrlName.Items.Add(New ListItem(CStr(dtbls.Rows(mintRowCnt)(0)), CStr(dtbls.Rows(mintRowCnt)(0))))
                        End If
                    Next
                End If
                dtbls = Nothing
            End If

            ' The earlier value is selected again only if the new list still contains it. An
            ' earlier empty value matches the "<Select>" item, and a value that has disappeared
            ' leaves the list with no explicit selection.
            If Not IsNothing(ctrlName.Items.FindByValue(CType(FnChkDBNull(StrValue, "String"), String))) Then
                ctrlName.Items.FindByValue(CType(FnChkDBNull(StrValue, "String"), String)).Selected = True
            End If

        Catch
            Throw
        End Try
    End Function
End Class
End Namespace
