' Code-behind for an ASP.NET page that turns XML messages and datasets from a back end into
' browser script, hidden-field state and control settings. Screen parameters arrive as the
' query-string values MID, SCR, MPT and ACR. They are kept in a pipe-separated hidden field so
' later postbacks can read them by position. Message handling loads the XML held in StrRtnErrMsg,
' chooses button settings from its MSGBOXSET node or from the action code, registers a startup
' script that shows the message, and may then rebuild the toolbar. Field values travel through
' ColnEntVar entries keyed by NAME and INNERTEXT, and some are copied into session, while
' ViewState carries the screen type, a pending toolbar change and the last message across
' postbacks.
Imports System.Web
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security


Imports System.Xml
Imports System.Data.SqlClient
Imports System.Web.Configuration

Imports TORTALORCBLL.clsGeneral


Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices


Namespace WELNONO
Partial Public Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page



    ''' <summary>
    ''' Updates every ColnEntVar entry whose NAME equals ItemName, replacing its INNERTEXT by
    ''' removing it and adding it back under the same key. With Append the old text is kept in
    ''' front, so "AB" and "C" give "ABC". It does not stop at the first match, and ColnEntVar must
    ''' be set before the call because UBound is taken on it directly.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)


        Try

            Dim iUBnd As Integer = UBound(ColnEntVar)
            Dim InnerText


            For i As Integer = 0 To iUBnd
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    InnerText = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(i).Add(InnerText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If

                End If
            Next
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first ColnEntVar entry named ItemName, or an empty string when
    ''' the array is Nothing or no entry matches.
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String

        Try
            Dim iUBnd As Integer

            FnRtnColValue = ""

            If Not IsNothing(ColnEntVar) Then
                iUBnd = UBound(ColnEntVar)
                For i As Integer = 0 To iUBnd
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Parses StrXML, which needs an ERRMSG root, and reports whether that root has at least one
    ''' direct child element named MsgType. When there is none, the function falls through and
    ''' returns False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim oNode As XmlNode
            Dim oXmlrow As xmlDocument
            Dim count As Integer

            oXmlrow = New XmlDocument()
            oXmlrow.LoadXml(StrXML)

            oNode = oXmlrow.selectsinglenode("ERRMSG")
            count = oNode.SelectNodes(MsgType).Count

            If count > 0 Then
                Return True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments, in parameter order. A missing element raises an exception, which is rethrown.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Try
            Dim GetXmlNode As XmlElement
            GetXmlNode = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = GetXmlNode.Item("BTNTYPE").InnerText
            StrDefFocus = GetXmlNode.Item("DEFFOCUS").InnerText
            StrDefEvent = GetXmlNode.Item("DEFEVENT").InnerText
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Builds and registers the startup script that shows the XML message in StrRtnErrMsg through
    ''' FnDispMsg. Button settings come from a MSGBOXSET node when the message has one, otherwise
    ''' from the Action code. For any code not listed they stay unset and enter the script as empty
    ''' text.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim oNode As XmlNode
            Dim oXmlrow As xmlDocument
            Dim Script As String
            Dim StrDefEvent, StrDefFocus, StrBtnType As String
            Dim Mode As String
            Dim IsIgnoreErrPresent As Boolean


            oXmlrow = New XmlDocument()
            oXmlrow.LoadXml(StrRtnErrMsg)

            oNode = oXmlrow.selectsinglenode("ERRMSG")

            If oNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(oXmlrow, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A"
                        ' The message's type nodes are upper case, as the OM writes them.
                        IsIgnoreErrPresent = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))

                        ' A C or A action that carries BREXCEPTIONS becomes a question: the prompt
                        ' text is appended to MSGVALUE, and the box offers yes and no with focus
                        ' on no.
                        If IsIgnoreErrPresent = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' An E action with no message text shows nothing and reloads the data instead. It
            ' leaves without registering a script or saving the message to ViewState.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            Else
                ' The message is encoded as a JavaScript string because it is XML placed inside
                ' single quotes in the script.
                Script = "<SCRIPT language='javascript'>FnDispMsg('" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + StrBtnType + "', 'Alert',true,'" + StrDefEvent + "','" + StrDefFocus + "');"
            End If

            ' After a toolbar action, a PROCESS message adds a call to FnAfterTBaction with the
            ' screen mode. Otherwise a VALIDATIONS message restores the toolbar action saved
            ' before the postback and rebuilds the toolbar. In both cases the mode is the
            ' ViewState ScrType when set, else Y or N from blnHasChildPage.
            If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                If Me.ViewState("ScrType") <> Nothing Then
                    Mode = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        Mode = "Y"
                    Else
                        Mode = "N"
                    End If
                End If
                HdnScrType.Value = Trim(Mode)
                Script = Script + "FnAfterTBaction('" + Trim(Mode) + "');"

            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If Me.ViewState("ScrType") <> Nothing Then
                    Mode = Me.ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        Mode = "Y"
                    Else
                        Mode = "N"
                    End If
                End If
                HdnScrType.Value = Trim(Mode)
                Script = Script + "objTB.Build('" + Trim(Mode) + "');objTB.fnChangeTBBtn('" + Trim(Mode) + "');"
            End If

            Script = Script + "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", Script)

            ' Kept in ViewState so the message, including any appended prompt, is available on the
            ' next postback.
            Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces the inner XML of the first TagName element with the current MSGVALUE text followed
    ''' by value, then returns the whole document as a string. For example, a MSGVALUE of "Saved"
    ''' plus " Do You Want to Continue? " becomes "Saved Do You Want to Continue? ".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String

        Try
            Dim xDom As New XmlDocument
            xDom.LoadXml(XMLStr)
            Dim oElement As XmlElement = xDom.GetElementsByTagName(TagName).Item(0)
            oElement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xDom.InnerXml
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element named TagName anywhere in the document, or an
    ''' empty string when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String

        Try
            Dim oNodeList As XmlNodeList
            Dim xDom As New XmlDocument

            xDom.LoadXml(Str)
            oNodeList = xDom.GetElementsByTagName(TagName)

            If oNodeList.Count > 0 Then
                Return (oNodeList(0).InnerXml)
            Else
                Return ("")
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the 1-based piece of a pipe-separated value, and the position must be at least 1.
    ''' For "10|SCR1|path|Y", position 2 gives "SCR1", while position 5 gives an empty string
    ''' because only four pieces exist.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim arrQueryStr(4) As String

            arrQueryStr = Split(Value, "|")

            If arrQueryStr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return (arrQueryStr(ForMenuOrScreenOrPathOrRights - 1))
            Else
                Return ("")
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Forwards to objUIFunctions with the session's UNQID, so the caller only supplies the screen
    ''' id and key fields.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch ex As Exception
            Throw
        End Try
    End Function

    'To AssignQueryString Values into Hidden Page 
    Private Function FnInitScrSessions()
        ' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR, taking each piece from the query string
        ' when present and otherwise from the same position of the previous hidden value. This
        ' lets values survive postbacks that have no query string: a previous "5|S1|P|R" and a
        ' request with only SCR=S2 give "5|S2|P|R".
        Try
            ' Read before the field is overwritten, because the fallbacks below need the old
            ' pieces.
            Dim StrPageQryStr As String = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageQryStr, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQryStr, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQryStr, 3) & "|"

            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(StrPageQryStr, 4)
            End If

            ' The fourth piece, ACR, is copied to HdnStrTag only when non-empty, so an empty value
            ' leaves the previous tag in place.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Maps a control's Checked property, resolved late-bound, to "Y" or "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return ("Y")
            Else
                Return ("N")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Checks the control only for exactly "Y"; "y", "N" or an empty string all uncheck it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)

        Try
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
    ''' Replaces DBNull with "" for String and with 0 for the listed numeric types, then removes CR
    ''' and LF characters and trims. For example, " ab" followed by a CR LF pair and "cd " becomes
    ''' "abcd", and a DBNull Int32 becomes "0". The type name is matched case-insensitively, and
    ''' other type names skip the null replacement.
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            Select Case UCase(Trim(CStr(StrType)))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If

                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets IsChildPage from the CHILD query value: absent or NO gives False, YES gives True, and
    ''' any other value leaves IsChildPage as it was. The result is saved to ViewState for later
    ''' postbacks.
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

            Me.ViewState("IsChildPage") = IsChildPage
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Session keys are prefixed with the screen id, the second piece of HdnPageQryStrVal. Only
    ''' when both the PrntTlBarAXN and CALLED entries exist is the parent toolbar action copied into
    ''' evOprtnTag and key field values restored from the CALLED entry.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrTmp As String


            StrTmp = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrTmp & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrTmp & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrTmp & "PrntTlBarAXN"))
                    ProcRetKeyFldValFrmSes(Session(StrTmp & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns each TBLOMTASK row with a non-empty CTLID into one FnTaskGroupsProp script call per
    ''' line, with the flag columns lower-cased and nulls turned into empty text. Each non-empty
    ''' FOCUSTOCTRL overwrites the saved focus control, so the last one in row order wins. With no
    ''' usable rows the result is Nothing, which VB compares equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim intRow As Integer
            Dim count As Integer
            Dim focustoctrl As String
            Dim clear As String
            Dim enable As String
            Dim visible As String
            Dim [readonly] As String
            Dim rowhide As String
            Dim Ctlid As String
            Dim Str As String

            Dim drPr As DataRow

            count = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For intRow = 0 To count

                drPr = dsFlds.Tables("TBLOMTASK").Rows(intRow)
                Ctlid = ""

                Ctlid = Trim(FnChkDBNull(drPr("CTLID"), "String"))
                enable = LCase(Trim(FnChkDBNull(drPr("ENABLE"), "String")))
                visible = LCase(Trim(FnChkDBNull(drPr("VISIBLE"), "String")))
                [readonly] = LCase(Trim(FnChkDBNull(drPr("READONLY"), "String")))
                rowhide = LCase(Trim(FnChkDBNull(drPr("ROWHIDE"), "String")))
                clear = LCase(Trim(FnChkDBNull(drPr("CLEARCTL"), "String")))
                focustoctrl = Trim(FnChkDBNull(drPr("FOCUSTOCTRL"), "String"))


                If Ctlid <> "" Then
                    Str = Str & "FnTaskGroupsProp('" & Ctlid & "','" & enable & "','" & visible & "','" & [readonly] & "','" & rowhide & "','" & clear & "')" & vbCrLf

                    If focustoctrl <> "" Then
                        ViewState("FocusToCtrl") = focustoctrl
                        SetFocus(focustoctrl)
                    End If
                End If

                drPr = Nothing
            Next
            Return Str
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Saves the generated script in ViewState and registers it, telling ProcRegStartOMTask whether
    ''' an OMTask startup script is already registered on this request. An empty result registers
    ''' nothing.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTaskGroup As String

            StrTaskGroup = FnOMTaskGroupsProp(dsFlds)


            If StrTaskGroup <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    Me.ViewState("OMTaskGroup") = StrTaskGroup
                    ProcRegStartOMTask(StrTaskGroup, False)
                Else
                    Me.ViewState("OMTaskGroup") = StrTaskGroup
                    ProcRegStartOMTask(StrTaskGroup, True)
                End If

            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Finds the DETAIL/Table whose PageCtlName equals StrName and writes ResValue into the first
    ''' PageCtlCaption beside it, changing xmlDoc in place. It returns ResValue when the caption was
    ''' written and strCaptn otherwise. An empty ResValue counts as Nothing in VB and skips the
    ''' lookup.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String

        Try
            Dim xPathStr As String
            Dim xNode As System.Xml.XmlNode
            Dim xNodeList As System.Xml.XmlNodeList
            Dim blnResult As Boolean
            blnResult = False

            If ResValue <> Nothing Then
                xPathStr = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"

                xNode = xmlDoc.SelectSingleNode(xPathStr)

                If Not IsNothing(xNode) Then
                    xNodeList = xNode.ParentNode.SelectNodes("PageCtlCaption")

                    If xNodeList.Count > 0 Then
                        xNodeList.Item(0).InnerText = ResValue
                        blnResult = True
                    End If
                End If
            End If

            If blnResult = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reads evOMSessionValue as comma-separated name|value pairs and stores each in session. For
    ''' example, "A|1,B|2" sets Session("A") to "1" and Session("B") to "2", and empty entries or
    ''' empty names are skipped.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim i As Integer
            Dim mylen As Integer
            Dim arSessval() As String
            Dim EachVal(2) As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                arSessval = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                mylen = arSessval.Length - 1
                For i = 0 To mylen
                    If arSessval(i) <> "" Then
                        ' An entry without a "|" is skipped; pieces
                        ' after the value are ignored.
                        EachVal = FnSplit(arSessval(i), "|")
                        If EachVal.Length > 1 AndAlso EachVal(0) <> "" Then
                            Session(EachVal(0)) = EachVal(1)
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
    ''' Runs control-specific setup. Only CBOExecTime is handled, refilled through FnFillcombo with
    ''' "FREQ"; other ids do nothing.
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
    ''' Holds back a pending dynamic toolbar change, stored as "action#...", and releases it on the
    ''' error-message path. On a normal call, a change whose action differs from the current ToolTxt
    ''' is parked in ViewState and the hidden field is cleared. When called from an error message, a
    ''' parked change whose action matches ToolTxt is put back into the hidden field and ViewState
    ''' is cleared.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim strArrTmp() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    strArrTmp = Split(HdnDynTlBrChange.Value, "#")
                    If strArrTmp(0) <> ToolTxt.Value Then
                        Me.ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If Me.ViewState("DynTlBar") <> "" Then
                    strArrTmp = Split(Me.ViewState("DynTlBar"), "#")
                    If strArrTmp(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = Me.ViewState("DynTlBar")
                        Me.ViewState("DynTlBar") = ""
                    End If

                End If
            End If


        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
End Namespace
