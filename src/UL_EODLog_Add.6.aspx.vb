' Server-side helpers for an ASP.NET page that read an ERRMSG XML reply, choose message-box
' buttons and register client scripts. They also rebuild a pipe-delimited hidden field of menu,
' screen, path and rights values, and turn task-group rows into client-side calls. Session values
' and dropdown items are filled from OM list calls. The methods share state through ViewState keys
' ("ScrType", "DynTlBar", "OMTaskGroup", "StrRtnErrMsg"), hidden fields and the page-level
' StrRtnErrMsg string. FnInitScrSessions must run before FnGetItAction, which reads the screen id
' from HdnPageQryStrVal.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONOFRW.FRW.TTXMLMessage
Imports Xml = System.Xml
Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Returns True when the ERRMSG root has at least one child element named MsgType. Otherwise
    ''' the function ends without a Return, so it yields the Boolean default False. A message
    ''' without an ERRMSG element makes the SelectNodes call throw, and that exception is rethrown.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim objXMLDoc As New Xml.XmlDocument
            objXMLDoc.LoadXml(StrXML)
            Dim ObjERRMSG As Xml.XmlNode
            ObjERRMSG = objXMLDoc.SelectSingleNode("ERRMSG")
            Dim Cnt As Integer = ObjERRMSG.SelectNodes(MsgType).Count
            If Cnt > 0 Then Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        'SECTION : Collecting values from MsgBoxSet subtree
        Try
            Dim ObjMsgBoxSet As Xml.XmlElement
            ObjMsgBoxSet = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = ObjMsgBoxSet.Item("BTNTYPE").InnerText
            StrDefFocus = ObjMsgBoxSet.Item("DEFFOCUS").InnerText
            StrDefEvent = ObjMsgBoxSet.Item("DEFEVENT").InnerText
            ObjMsgBoxSet = Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds and registers the client script that shows StrRtnErrMsg, or reloads data instead when
    ''' an "E" action has no message text. An explicit MSGBOXSET in the message overrides the
    ''' Action-based defaults. Actions outside both Case lists leave the button strings Nothing, and
    ''' these concatenate into the script as empty text.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            'SECTION : INITIALISING THE SCRIPT

            'Used to initialise the message script and to append the message type.
            Dim StrScript As String
            'Used to define message box type, default button and default event.
            Dim Icons, StrDefFocus, StrDefEvent As String
            Dim strScrType As String

            Dim XMlDoc As New Xml.XmlDocument
            XMlDoc.LoadXml(StrRtnErrMsg)
            Dim XErrmsg As Xml.XmlNode
            XErrmsg = XMlDoc.SelectSingleNode("ERRMSG")
            If XErrmsg.SelectNodes("MSGBOXSET").Count > 0 Then
                ' The three strings are filled by reference, in the argument order shown here.
                FnMsgBoxSettings(XMlDoc, Icons, StrDefEvent, StrDefFocus)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        Icons = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A"
                        ' XPath matching is case-sensitive; the message's type nodes are upper case,
                        ' as the OM writes them.
                        Dim IsValidation As Boolean = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If IsValidation = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            Icons = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            Icons = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' An "E" action with nothing to show skips the message box entirely, reloads via
            ' FnRetriveFromDs and registers no script.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If

            'msgbox function call
            StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & Icons & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "');"
            ' After a toolbar action that produced a PROCESS message, the screen type comes from
            ' ViewState, else "Y" for a page with child pages, else "N", and the client continues
            ' with FnAfterTBaction.
            If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                'If Strtype like NEW-CLICK AND PAGE HAS NO CHILDPAGE THEN
                If ViewState("ScrType") <> Nothing Then
                    strScrType = ViewState("ScrType")
                    'ElseIf Strtype like NEW-CLICK AND PAGE HAS CHILDPAGE THEN
                ElseIf blnHasChildPage = True Then
                    strScrType = "Y"
                Else
                    strScrType = "N"
                End If

                HdnScrType.Value = Trim(strScrType)
                StrScript = StrScript & "FnAfterTBaction('" & Trim(strScrType) & "');"

            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                ToolTxt.Value = ViewState("PreTBAction")
                If ViewState("ScrType") <> Nothing Then
                    strScrType = ViewState("ScrType")
                    'ElseIf Strtype like NEW-CLICK AND PAGE HAS CHILDPAGE THEN
                ElseIf blnHasChildPage = True Then
                    strScrType = "Y"
                Else
                    strScrType = "N"
                End If

                HdnScrType.Value = Trim(strScrType)
                StrScript = StrScript & "objTB.Build('" & Trim(strScrType) & "');" & _
                                        "objTB.fnChangeTBBtn('" & Trim(strScrType) & "');"
            End If
            StrScript = StrScript + "</SCRIPT>"


            ' ASP.NET keeps only the first script registered under a given key in a request, so a
            ' second call in the same request does not replace this one.
            RegisterStartupScript("ErrorMsg", StrScript)
            ' Kept in ViewState so that later postbacks can see the message that was last shown.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Appends value to the current MSGVALUE text and returns the whole document as a string. For
    ''' example, "Record exists." becomes "Record exists. Do You Want to Continue? ".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String

        Try
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.LoadXml(XMLStr)
            Dim elemList As Xml.XmlElement = CType(xmlDoc.GetElementsByTagName(TagName).Item(0), Xml.XmlElement)
            elemList.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xmlDoc.InnerXml
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or ""
    ''' when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.LoadXml(Str)
            Dim nodelist As Xml.XmlNodeList
            nodelist = xmlDoc.GetElementsByTagName(TagName)
            If nodelist.Count > 0 Then
                Return nodelist.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the 1-based piece of a "|"-delimited value, where 1 is menu, 2 screen, 3 path and 4
    ''' rights. For example, "M1|S7|P|R2" with 2 gives "S7", and any position past the last piece
    ''' gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        'ForMEnuOrScreenOrPathOrRights takes 1 for Menu 2 for Screen 3 for Path 4 for Rights
        Try
            Dim Splitarr(4) As String
            Splitarr = Split(Value, "|")
            If Splitarr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return Splitarr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Delegates to the shared UI functions, passing the session's UNQID together with the screen
    ''' id and key fields.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each piece is taken from the query string when
    ''' it is present, or else from the same position of the previous hidden value, so values
    ''' survive postbacks that carry no query string.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim TmpHdnPageQrystrVal As String
            TmpHdnPageQrystrVal = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(TmpHdnPageQrystrVal, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(TmpHdnPageQrystrVal, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(TmpHdnPageQrystrVal, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(TmpHdnPageQrystrVal, 4)
            End If
            ' The rights piece is copied to HdnStrTag only when it is non-empty, so an earlier tag
            ' is never blanked.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Ctrl is late-bound; any object with a Checked property works, and the result is mapped to
    ''' "Y" or "N".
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

    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Only an exact upper-case "Y" checks the control; every other value, including "y"
            ' and "", unchecks it.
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
    ''' DBNull becomes "" for "String" or 0 for the numeric type names, matched case-insensitively.
    ''' Line breaks are then stripped and the value trimmed, so a DBNull Int32 comes back as "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            StrType = UCase(Trim(StrType))
            Select Case StrType
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select
            'remove the line break characters
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' A CHILD value other than YES or NO leaves IsChildPage as it was; the result is then
    ''' persisted in ViewState.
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
    ''' Session keys are prefixed with the screen id from HdnPageQryStrVal. Both the parent toolbar
    ''' action and the CALLED entry must exist before the operation tag is set and the key fields
    ''' are restored.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim CurIdentifier As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(CurIdentifier & "PrntTlBarAXN") Is Nothing Then
                If Not Session(CurIdentifier & "CALLED") Is Nothing Then
                    Call FnChangeColValues("evOprtnTag", Session(CurIdentifier & "PrntTlBarAXN"), False)
                    Call ProcRetKeyFldValFrmSes(Session(CurIdentifier & "CALLED"))
                    'CONTINUE PROCESS
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) script call per TBLOMTASK row that has a non-blank CTLID,
    ''' each followed by a CrLf. The flag columns are lower-cased. With no qualifying rows the
    ''' result is Nothing, which VB compares as equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrOMProp As String
            For Cnt As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim ObjRow As DataRow
                ObjRow = dsFlds.Tables("TBLOMTASK").Rows(Cnt)
                Dim StrCtlID, StrEnable, StrVisible, StrReadonly, StrRowHide, StrClearCtl As String
                Dim StrFocusToCtl As String = ""
                StrCtlID = Trim(FnChkDBNull(ObjRow("CTLID"), "String"))
                StrEnable = LCase(Trim(FnChkDBNull(ObjRow("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(ObjRow("VISIBLE"), "String")))
                StrReadonly = LCase(Trim(FnChkDBNull(ObjRow("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(ObjRow("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(ObjRow("CLEARCTL"), "String")))
                StrFocusToCtl = Trim(FnChkDBNull(ObjRow("FOCUSTOCTRL"), "String"))
                If Not StrCtlID = "" Then
                    StrOMProp = StrOMProp & "FnTaskGroupsProp('" & StrCtlID & "','" & StrEnable & "','" & StrVisible & "','" & StrReadonly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf
                    ' When several rows name a focus control, ViewState keeps the last one.
                    If StrFocusToCtl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusToCtl
                        SetFocus(StrFocusToCtl)
                    End If
                End If
                ObjRow = Nothing
            Next
            Return StrOMProp
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Both branches store the script in ViewState for later postbacks. The second argument tells
    ''' ProcRegStartOMTask whether "OMTask" is already registered in this request.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMProps As String
            StrOMProps = FnOMTaskGroupsProp(dsFlds)
            If Not StrOMProps = "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrOMProps
                    ProcRegStartOMTask(StrOMProps, False)
                Else
                    ViewState("OMTaskGroup") = StrOMProps
                    ProcRegStartOMTask(StrOMProps, True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' When ResValue is non-empty and the DETAIL/Table row for StrName exists with a
    ''' PageCtlCaption, that caption in xmlDoc is overwritten and ResValue is returned. In every
    ''' other case the document is untouched and strCaptn is returned.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim xmlNodLst As Xml.XmlNodeList
            Dim xmlNod As Xml.XmlNode

            Dim BlnAsgn As Boolean = False
            ' In VB, Nothing compares equal to "", so an empty resource string also falls back to
            ' the normal caption.
            If Not ResValue = Nothing Then 'If no caption from resource, it must take Normal xml
                Dim xNodePath As String = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNod = xmlDoc.SelectSingleNode(xNodePath)
                If Not IsNothing(xmlNod) Then
                    xmlNodLst = xmlNod.ParentNode.SelectNodes("PageCtlCaption")

                    If xmlNodLst.Count > 0 Then
                        xmlNodLst.Item(0).InnerText = ResValue
                        BlnAsgn = True
                    End If
                End If
            End If
            If BlnAsgn = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies name|value pairs from evOMSessionValue into Session. For example, "USR|42,BR|07" sets
    ''' Session("USR")="42" and Session("BR")="07".
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                Dim SessValPair() As String
                SessValPair = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                For Cnt As Integer = 0 To SessValPair.Length - 1
                    If SessValPair(Cnt) <> "" Then
                        Dim sessVal(2) As String
                        sessVal = FnSplit(SessValPair(Cnt), "|")
                        ' A pair without "|" or with an empty name is skipped; any text after a
                        ' second "|" is ignored.
                        If sessVal.Length > 1 AndAlso sessVal(0) <> "" Then
                            Session(sessVal(0)) = sessVal(1)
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
    ''' Only CBOExecTime has a specific task, which reloads its items from the "FREQ" list; other
    ''' ids do nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOExecTime"
                    FnFillcombo(CBOExecTime, "FREQ")

            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Called normally, this parks a pending dynamic-toolbar change in ViewState when its first "#"
    ''' segment differs from the current toolbar text. Called from the error-message path, it
    ''' restores the parked value to the hidden field once the toolbar text matches again.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            '' To avoid the Lost Initial value of evDynTlBrChange by restoring the value to 
            '' hidden variable after ErrMsg call when EntryMode = 7.
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim DynToolBar() As String
                    DynToolBar = Split(HdnDynTlBrChange.Value, "#")
                    If Not _
                    DynToolBar(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim DynToolBar() As String
                    DynToolBar = Split(ViewState("DynTlBar"), "#")
                    If DynToolBar(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Refills a dropdown from the OM list for strPurpose while keeping the user's selection. The
    ''' request XML is built from ColnEntVar and dsFlds, stamped with the current date and time in
    ''' evDateTime.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            'SECTION 1 : Declaration of variables
            Dim ds As DataSet    'Dataset 
            Dim rowCount As Integer ' Used To hold The Row count
            Dim CurRow As Integer 'Used for looping the dataset
            Dim SelText As String = "<Select>" 'Used To Store The Currently Selected Text 
            Dim SelValue As String = "" 'Used To Store The Currently Selected Value 

            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'SECTION 2 : To Get
            ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")

            ' The selection is captured before Items.Clear, which would discard it.
            If Not IsNothing(ctrlName.SelectedItem) Then
                SelText = ctrlName.SelectedItem.Text
                SelValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()  'Removes all the existing items from the list

            ' The placeholder has value "", so a list with no prior selection reselects it below.
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If ds.Tables.Count > 0 Then ' To Check If Dataset Is Nothing
                Dim dt As DataTable = ds.Tables(0) ' To take The First Datatable Object
                If dt.Rows.Count > 0 Then ' To Check If the datatable object contains atleast one row
                    rowCount = dt.Rows.Count - 1
                    'Check the DataSet Hold two Fields Or not
                    For CurRow = 0 To rowCount
                        ' With two or more columns, column 0 is the text and column 1 the value;
                        ' with one column, column 0 serves as both.
                        If dt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dt.Rows(CurRow).Item(0), dt.Rows(CurRow).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dt.Rows(CurRow).Item(0), dt.Rows(CurRow).Item(0)))
                        End If
                    Next
                End If
                dt = Nothing
            End If
            ' To select In drop down list Box
            Dim SelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(SelValue, "String"))
            If Not IsNothing(SelItem) Then SelItem.Selected = True
        Catch ex As Exception
            Throw
        End Try
    End Function


End Class
End Namespace
