#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
#End Region

Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region "DeclareVariables"

#End Region

#Region "LoadCodeBehindByColnEntVar"

    ' ''******************************************************************************************************************
    ''' <summary>Changes the value of first object in the list whose NAME attribute equals ItemName</summary>
    ''' <param name="ItemName">String</param>
    ''' <param name="ItemValue">String</param>
    ''' <param name="Append">Boolean</param>
    ''' <returns n></returns>
    ''' <remarks>None</remarks>
    ''' <history> 
    ''' </history>
    ''' <RTSEffort> 
    '''     <Date></Date>
    '''     <ApproxLOC></ApproxLOC>
    '''     <ActualLOC></ActualLOC>
    '''     <Programmer></Programmer>   
    ''' </RTSEffort>
    ''' <example>None</example>
    ''' <example>None</example>
    '''''***********************************************************************************************************************
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ' Every entry whose NAME equals ItemName is updated, not just the first one, because the
        ' loop never exits early. With Append set, the new text is added after the old INNERTEXT,
        ' so "A" plus "B" gives "AB".
        Try
            Dim i As Integer
            For i = 0 To UBound(ColnEntVar)
                ' The match on NAME is exact and case-sensitive under the default text comparison,
                ' so "evoprtntag" would not match "evOprtnTag".
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    Dim Temp = ColnEntVar(i).Item("INNERTEXT")
                    ' The old INNERTEXT is removed before the new one is added, so the key can be
                    ' added again under the same name instead of clashing with the existing entry.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(Temp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ' ''******************************************************************************************************************
    ''' <summary>Return  the value of first object in the list whose NAME attribute equals ItemName</summary>
    ''' <param name="ItemName">String</param>
    ''' <returns n></returns>
    ''' <remarks>None</remarks>
    ''' <history> 
    ''' </history>
    ''' <RTSEffort> 
    '''     <Date></Date>
    '''     <ApproxLOC></ApproxLOC>
    '''     <ActualLOC></ActualLOC>
    '''     <Programmer></Programmer>   
    ''' </RTSEffort>
    ''' <example>None</example>
    ''' <example>None</example>
    '''''***********************************************************************************************************************
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            ' The result starts as an empty string, so a missing collection or an unknown ItemName
            ' both return "" rather than Nothing.
            FnRtnColValue = ""
            If Not ColnEntVar Is Nothing Then
                Dim i As Integer
                For i = 0 To UBound(ColnEntVar)
                    ' Only the first entry with this NAME is read. The loop exits at once, so
                    ' later duplicates are never returned.
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FunctionIsMsgTypeExist"
    ' ''******************************************************************************************************************
    ''' <summary>Gets the Messages Set in StrXML and returns True if the Particular Message Type is found</summary>
    ''' <param name="StrXML">String.Should contain the Sets of Messages</param>
    ''' <param name="MsgType">String.Contains Type of the Message which needs to be checked in the StrXML</param>
    ''' <returns>Boolean</returns>
    ''' <remarks>FnIsMsgTypeExist(StrRtnErrMsg, "<VALIDATIONS>")</remarks>
    ''' <history> 
    ''' </history>
    ''' <RTSEffort> 
    '''     <Date></Date>
    '''     <ApproxLOC></ApproxLOC>
    '''     <ActualLOC></ActualLOC>
    '''     <Programmer></Programmer>   
    ''' </RTSEffort>
    ''' <example>None</example>
    ''' <example>None</example>
    '''''***********************************************************************************************************************
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim oXmlDoc As XmlDocument
        Dim oNode As XmlNode
        Dim i As Integer

        Try

            oXmlDoc = New XmlDocument
            ' StrXML must be well-formed XML whose root element is ERRMSG. Otherwise LoadXml
            ' throws, or oNode is Nothing and the next line throws, and the error is rethrown to
            ' the caller.
            oXmlDoc.LoadXml(StrXML)
            oNode = oXmlDoc.SelectSingleNode("ERRMSG")
            ' MsgType is used as an XPath relative to ERRMSG, so only direct children count.
            ' Callers pass upper-case names such as "BREXCEPTIONS", "PROCESS" and "VALIDATIONS",
            ' and a lower-case name would find nothing.
            i = oNode.SelectNodes(MsgType).Count
            If i > 0 Then
                ' When nothing matches, the function is never assigned and so returns False, the
                ' default for Boolean.
                FnIsMsgTypeExist = True
            End If

        Catch
            Throw
        End Try
    End Function
#End Region


#Region "FunctionMsgBoxSettings"
    ' ''******************************************************************************************************************
    ''' <summary>After the MessageBoxSet has been fetched ,It makes the Button's to de displayed in the message Box</summary>
    ''' <param name="XDoc">XMLDocument</param>
    ''' <param name="StrBtnType">String</param>
    ''' <param name="StrDefFocus">String</param>
    ''' <param name="StrDefEvent">String</param>
    ''' <remarks>None</remarks>
    ''' <history> 
    ''' </history>
    ''' <RTSEffort> 
    '''     <Date></Date>
    '''     <ApproxLOC></ApproxLOC>
    '''     <ActualLOC></ActualLOC>
    '''     <Programmer></Programmer>   
    ''' </RTSEffort>

    '''''***********************************************************************************************************************
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XNod As XmlElement

            ' The MSGBOXSET element under ERRMSG must hold the BTNTYPE, DEFFOCUS and DEFEVENT
            ' children. If any one is missing, Item returns Nothing and reading InnerText throws.
            XNod = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")

            ' The three ByRef arguments receive the element texts directly, and the caller passes
            ' them straight into the FnDispMsg script call.
            StrBtnType = XNod.Item("BTNTYPE").InnerText
            StrDefFocus = XNod.Item("DEFFOCUS").InnerText
            StrDefEvent = XNod.Item("DEFEVENT").InnerText

            XNod = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region


#Region "APPLICATIONSPECIFICPROCEDURES"

    ''*******************************************************************************
    ''Purpose:   Calls "ProcessMessage" procedure and registers "FnDispMsg" Procedure
    ''Input:     
    ''Output:    
    ''Remarks:    
    ''Created:   13/02/2006
    ''*******************************************************************************
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrScript As String

        Dim StrMsgBoxBTNS As String
        Dim StrMsgBoxDEFFOCUS As String
        Dim StrMsgBoxDEFEVNT As String

        Try
            Dim strTmpScrType As String
            Dim XMLDoc As New XmlDocument
            ' StrRtnErrMsg holds the ERRMSG XML built by earlier processing. Its MSGBOXSET,
            ' message-type children and MSGVALUE decide both the buttons and the follow-up script.
            XMLDoc.LoadXml(StrRtnErrMsg)
            Dim XMLNode As XmlNode
            XMLNode = XMLDoc.SelectSingleNode("ERRMSG")

            ' An explicit MSGBOXSET in the message takes priority over the defaults chosen below
            ' from Action.
            If XMLNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XMLDoc, StrMsgBoxBTNS, StrMsgBoxDEFFOCUS, StrMsgBoxDEFEVNT)
            Else
                ' An Action that matches neither Case leaves the three button strings as Nothing.
                ' They then join the script as empty text.
                Select Case Action
                    'case the action is Validate,Forward,PreBrowse
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        StrMsgBoxBTNS = "ok"
                        StrMsgBoxDEFFOCUS = "ok"
                        StrMsgBoxDEFEVNT = "ok"

                        'case the action is from record movement
                    Case "C", "A"
                        ' For record movement ("C" or "A"), business-rule exceptions become a
                        ' yes/no question. For example, MSGVALUE "Rate missing" becomes "Rate
                        ' missing Do You Want to Continue? " with yes focused and no as the
                        ' default event.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            ' FnSetTagValue adds the question after the current MSGVALUE content
                            ' and returns the whole document re-serialised, so StrRtnErrMsg is
                            ' replaced by the new XML.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrMsgBoxBTNS = "yesno"
                            StrMsgBoxDEFFOCUS = "yes"
                            StrMsgBoxDEFEVNT = "no"
                        Else
                            StrMsgBoxBTNS = "ok"
                            StrMsgBoxDEFFOCUS = "ok"
                            StrMsgBoxDEFEVNT = "ok"
                        End If
                End Select
            End If

            ' Because And is not short-circuiting, FnGetTagValue parses the message even when
            ' Action is not "E". For "E" with an empty MSGVALUE, no message is shown and the data
            ' is reloaded through FnRetriveFromDs instead.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' JavaScriptStringEncode escapes quotes and line breaks in the XML, so it can sit
                ' inside the single-quoted JavaScript literal passed to FnDispMsg.
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + StrMsgBoxBTNS + "', 'Alert',true,'" + StrMsgBoxDEFFOCUS + "','" + StrMsgBoxDEFEVNT + "');"
                ' After a toolbar action, a PROCESS message also runs FnAfterTBaction. It takes
                ' the screen type from ViewState if present, otherwise "Y" or "N" from
                ' blnHasChildPage. The value is trimmed and mirrored into HdnScrType.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If ViewState("ScrType") <> Nothing Then
                        strTmpScrType = CType(ViewState("ScrType"), String)
                    Else
                        If blnHasChildPage Then
                            strTmpScrType = "Y"
                        Else
                            strTmpScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(strTmpScrType)
                    StrScript += "FnAfterTBaction('" & Trim(strTmpScrType) & "');"
                Else
                    ' On validation errors the toolbar is put back as it was before the action.
                    ' ToolTxt gets the saved PreTBAction, and the toolbar is rebuilt for the same
                    ' screen type worked out in the branch above.
                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        ToolTxt.Value = ViewState("PreTBAction")
                        If ViewState("ScrType") <> Nothing Then
                            strTmpScrType = CType(ViewState("ScrType"), String)
                        Else
                            If blnHasChildPage Then
                                strTmpScrType = "Y"
                            Else
                                strTmpScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(strTmpScrType)
                        StrScript += "objTB.Build('" & Trim(strTmpScrType) & "');objTB.fnChangeTBBtn('" & Trim(strTmpScrType) & "');"
                    End If
                End If
                StrScript += "</SCRIPT>"

                ' The script is registered under the key "ErrorMsg". A second registration with
                ' the same key in one request is ignored, so only the first message script runs.
                Page.RegisterStartupScript("ErrorMsg", StrScript)
                ' The final message, including any appended question, is kept in ViewState for the
                ' next postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If

        Catch
            Throw
        End Try
    End Function


    ''*******************************************************************************
    ''Purpose: To set value to InnerXml for ERRMSG Nodes
    ''Input:     
    ''Output:
    ''Remarks:    
    ''Created:
    ''*******************************************************************************
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim document As New XmlDocument
            ' XMLStr must be well-formed XML, or LoadXml throws and the exception is rethrown.
            document.LoadXml(XMLStr)
            ' GetElementsByTagName searches the whole document, so the first TagName element at
            ' any depth is used. If there is none, Xel is Nothing and the assignment below throws.
            Dim Xnodelist As XmlNodeList = document.GetElementsByTagName(TagName)
            Dim Xel As XmlElement = Xnodelist.Item(0)
            ' The new content is always built from the existing MSGVALUE text plus value, whatever
            ' TagName is. It is assigned as InnerXml, so value is parsed as markup rather than
            ' stored as plain text.
            Xel.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            ' The caller gets back the whole modified document as a string, not just the changed
            ' element.
            Return document.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''*******************************************************************************
    ''Purpose: To get value for tags(Actioncde1...4 and Msgvalue1...4)
    ''Input:     
    ''Output:
    ''Remarks:    
    ''Created:
    ''*******************************************************************************
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim document As New XmlDocument
            document.LoadXml(Str)
            ' The search covers all depths, and only the first element with this name is read.
            Dim Xnodelist As XmlNodeList = document.GetElementsByTagName(TagName)
            If Xnodelist.Count > 0 Then
                ' InnerXml keeps any child markup, so a MSGVALUE holding elements returns their
                ' tags too, not just text. A missing tag returns "".
                Return Xnodelist.Item(0).InnerXml()
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''*******************************************************************************
    ''Purpose:   return the page name/screen type/Screen ID from HdnPageQryStrVal
    ''Input:   PageHdnValue ,
    ''Output:   String after seperating
    ''Remarks:    
    ''Created:    
    ''*******************************************************************************
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim ArrPageName(4) As String
            ' Value is split on "|" into parts such as MID|SCR|MPT|ACR, and the fixed array size
            ' declared above is discarded. For example, "M01|SCR5|P|R" with index 2 gives "SCR5".
            ArrPageName = Split(Value, "|")
            ' The index is 1-based and must be at least 1. An index past the last part returns "".
            ' An empty Value splits into one empty part, so index 1 gives "".
            If ArrPageName.Length >= ForMenuOrScreenOrPathOrRights Then
                Return ArrPageName(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''*******************************************************************************
    ''Purpose: to get unauthorized recid based on  Screeen Id and key field values
    ''Input: PK Field value,Screeen Id,Page object.
    ''Output:Returns RecID.
    ''Remarks:
    ''Created: 
    ''*******************************************************************************
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' The lookup is delegated with the session value UNQID added, so it depends on that
            ' session entry being set.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

    Private Function FnInitScrSessions()
        Dim StrPageHdnValue As String
        Dim ElemHdnobj As System.Web.UI.HtmlControls.HtmlInputHidden
        Try
            ' The old hidden value is copied before it is overwritten. Each fallback below reads
            ' its part from this snapshot, not from the half-rebuilt field.
            StrPageHdnValue = HdnPageQryStrVal.Value
            ' A missing query parameter compares equal to "" in VB, so an absent MID falls back to
            ' part 1 of the previous value. For example, old "M|S|P|R" with only SCR=X in the
            ' query gives "M|X|P|R".
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnValue, 1) & "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & Request.QueryString("SCR") & "|"
            Else
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & FnRetPageHdnVal(StrPageHdnValue, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & Request.QueryString("MPT") & "|"
            Else
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & FnRetPageHdnVal(StrPageHdnValue, 3) & "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & Request.QueryString("ACR")
            Else
                ElemHdnobj = HdnPageQryStrVal
                ElemHdnobj.Value = ElemHdnobj.Value & FnRetPageHdnVal(StrPageHdnValue, 4)
            End If

            ' The fourth part, ACR, has no trailing separator. When it is non-empty it is also
            ' copied into HdnStrTag, and an empty part leaves HdnStrTag unchanged.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' Ctrl is late-bound, so any object with a Checked property works. An object without
            ' one throws at run time.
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
            ' Only the exact upper-case "Y" checks the control. "y", "N", "" or anything else
            ' clears it, so it mirrors the output of FnRtnBlnValue.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Sql to UI format"

    ''*******************************************************************************
    ''Purpose: Trims the value from DB and passes value for DataBase NULL values
    ''Inputs strValue (value from DB), 
    ''       StrType (Type of strValue(for UI display))
    ''Output:Trimmed value passes
    ''Remarks:
    ''Created: 
    ''*******************************************************************************
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            ' StrType is compared after trimming and upper-casing, so " int32 " matches the Int32
            ' case. Types not listed leave a DBNull value as it is.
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
            ' All line breaks are removed and the result is trimmed. For example, "  ab" & vbCrLf
            ' & "cd " becomes "abcd", and a DBNull Int32 becomes 0 and comes back as "0".
            strValue = Replace(strValue, vbNewLine, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Verify Child Page"
    Private Function FnVerifyChildPage()
        Try
            ' With no CHILD parameter the page is treated as not a child. "YES" and "NO" must
            ' match exactly, and any other value leaves IsChildPage as it was.
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            Else
                If Request.QueryString("CHILD") = "YES" Then
                    IsChildPage = True
                Else
                    If Request.QueryString("CHILD") = "NO" Then
                        IsChildPage = False
                    End If
                End If
            End If
            ' The result is kept in ViewState so that later postbacks can read it even without the
            ' query string.
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get It Action"

    ' **********************************************************************************
    '   Function Name   -   FnGetItAction
    '   Date            -   26-12-10
    '   Parameters      -   None
    '   Returns         -   None
    '   Function Use    -   Looks for the values that comes from TB when main toolbar button is clicked
    ' **********************************************************************************
    Private Function FnGetItAction()
        Dim PgNme As String
        Try
            ' The screen part (part 2) of HdnPageQryStrVal is the prefix for the session keys, so
            ' each screen reads only its own parent-toolbar action and called-key entries.
            PgNme = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both session entries must be present. The pending parent toolbar action then becomes
            ' evOprtnTag, and the key field values are restored from the CALLED entry.
            If Session(PgNme & "PrntTlBarAXN") IsNot Nothing Then
                If Session(PgNme & "CALLED") IsNot Nothing Then
                    FnChangeColValues("evOprtnTag", Session(PgNme & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(PgNme & "CALLED"))
                End If
            End If

        Catch
            Throw
        End Try
    End Function

#End Region


#Region "OMTASK"

    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim RowCt As Integer
            Dim DRow As DataRow
            Dim counter As Integer
            Dim OMRetString As String
            Dim controlID, Enable, Visible, ReadOnly1, RowHide, ClearCtl As String
            Dim FocusToCtrl As String

            ' RowCt is the last row index, so an empty TBLOMTASK gives -1 and the loop body never
            ' runs.
            RowCt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For counter = 0 To RowCt
                DRow = dsFlds.Tables("TBLOMTASK").Rows(counter)
                controlID = ""
                controlID = Trim(FnChkDBNull(DRow.Item("CTLID"), "String"))
                ' The flags are lower-cased before they go into the script, so "TRUE" and "True"
                ' reach FnTaskGroupsProp as "true". CTLID and FOCUSTOCTRL keep their case, since
                ' they name controls.
                Enable = LCase(Trim(FnChkDBNull(DRow.Item("ENABLE"), "String")))
                Visible = LCase(Trim(FnChkDBNull(DRow.Item("VISIBLE"), "String")))
                ReadOnly1 = LCase(Trim(FnChkDBNull(DRow.Item("READONLY"), "String")))
                RowHide = LCase(Trim(FnChkDBNull(DRow.Item("ROWHIDE"), "String")))
                ClearCtl = LCase(Trim(FnChkDBNull(DRow.Item("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(DRow.Item("FOCUSTOCTRL"), "String"))
                ' Rows with an empty CTLID add nothing to the script. Each other row adds one
                ' FnTaskGroupsProp call line.
                If controlID <> "" Then
                    OMRetString = OMRetString & "FnTaskGroupsProp('" & controlID & "','" & Enable & "','" & Visible & "','" & ReadOnly1 & "','" & RowHide & "','" & ClearCtl & "')" & vbNewLine
                    ' Each row with a focus target calls SetFocus and overwrites ViewState, so the
                    ' last such row in table order decides the stored focus.
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                DRow = Nothing
            Next
            ' If no row adds a line, the string is still Nothing. The caller's test Nothing <> ""
            ' is False in VB, so no script is registered.
            Return OMRetString
        Catch
            Throw
        End Try
    End Function

    ''*******************************************************************************
    ''Purpose:  Gets the OM Task group and assigns the properties,values 
    ''Input:     
    ''Output:    
    ''Remarks:   
    ''Created:   
    ''*******************************************************************************
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrOMTaskGroup As String
            StrOMTaskGroup = FnOMTaskGroupsProp(dsFlds)

            ' Both branches keep the script in ViewState. The second argument tells
            ' ProcRegStartOMTask whether a startup script with the key "OMTask" is already
            ' registered on this page.
            If StrOMTaskGroup <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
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

    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim Valforcaptn As Boolean
        Dim xmlnodelist As System.Xml.XmlNodeList
        Dim Xnode As XmlNode

        Dim Str As String
        Try
            Valforcaptn = False
            ' A Nothing or empty ResValue is treated the same way, since "" equals Nothing in VB.
            ' The XML is then left untouched and strCaptn is returned.
            If Not ResValue = Nothing Then
                ' The XPath starts at the document, so the root element must be DETAIL. It finds
                ' the first Table row whose PageCtlName equals StrName and steps back to its
                ' parent to reach PageCtlCaption.
                Str = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Xnode = xmlDoc.SelectSingleNode(Str)
                If Not IsNothing(Xnode) Then
                    xmlnodelist = Xnode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlnodelist.Count > 0 Then
                        xmlnodelist.Item(0).InnerText = ResValue
                        Valforcaptn = True
                    End If
                End If
            End If

            ' The caption in xmlDoc is changed in place only when the row and its PageCtlCaption
            ' both exist. Otherwise the caption passed in is returned unchanged.
            If Valforcaptn Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "OMSessionValue"


    Private Function FnAssgnSessValFrmOM()
        Dim arr1, arr2 As String()
        Dim Length As Integer
        Dim counter As Integer
        Try
            If Not (FnRtnColValue("evOMSessionValue") = "") Then
                'need to split it based on "," comma because session value will be stored in format  sessionname|value,sessionname|value, etc.
                arr1 = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                ' For example, "LANG|EN,BR|01" sets Session("LANG") = "EN" and Session("BR") =
                ' "01". Empty entries from stray commas are skipped.
                Length = arr1.Length - 1
                For counter = 0 To Length
                    If Not (arr1(counter) = "") Then
                        ReDim arr2(2)
                        ' The array size set by ReDim is replaced by the Split result. An entry
                        ' like "A|1|x" still stores just "1", and an entry with no "|" gives a
                        ' single part and is skipped.
                        arr2 = FnSplit(arr1(counter), "|")
                        If arr2.Length > 1 AndAlso Not arr2(0) = "" Then
                            Session(arr2(0)) = arr2(1)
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
            ' This is a thin wrapper over VB Split. It returns every piece, including empty ones
            ' between adjacent separators.
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

#End Region


#Region "App specific"

    ''*******************************************************************************
    ''Purpose: Perform control specific tasks at Pageload
    ''Input:     
    ''Output:    Control specific code behind tasks
    ''Remarks:   
    ''Created:   
    ''*******************************************************************************
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Only CBOExecTime has a specific task, filling it from the "FREQ" list. Any other
            ' control ID does nothing.
            Select Case CtlID
                Case "CBOExecTime"
                    'To fill the combo box with the respective values
                    FnFillcombo(CBOExecTime, "FREQ")
            End Select
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "ErrorConfirmation"

    ''*******************************************************************************
    ''Order of flow:
    ''   1.FnRecModifyStatus 
    ''   2.process1
    ''   3.FnRecModifyStatus
    ''   4.FnShowMsgPage
    ''Purpose: To determine type of record movement and to Move to crct record as per the action
    ''Input:   
    ''Output:
    ''Remarks: used directly in process1
    ''Created:
    ''*******************************************************************************
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            ' On a normal pass, a toolbar change whose first "#" part differs from the current
            ' toolbar action is parked in ViewState. The hidden field is then cleared, so it is
            ' not applied yet.
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim ArrStr() As String
                    'The value in HdnDynTlBrChange.Value  is assigned from page UL_FFLib_TlBarMain or UL_FFLib_CallReqToolBar or UL_FFLib_OrdToolBar
                    ArrStr = Split(HdnDynTlBrChange.Value, "#")
                    ' An empty HdnDynTlBrChange skips this block. A value with no "#" compares as
                    ' a whole against ToolTxt.
                    If ArrStr(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' When called after an error message, the parked change is restored only if its
                ' action again matches ToolTxt. ViewState is then cleared, so the change is
                ' applied once.
                If ViewState("DynTlBar") <> "" Then
                    Dim ArrStr() As String
                    ArrStr = Split(ViewState("DynTlBar"), "#")
                    If ArrStr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
