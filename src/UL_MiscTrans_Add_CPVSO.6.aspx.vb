Imports System.Data.SqlClient
Imports System.Xml
Imports WELNONOFRW.FRW.TTBSODBTransfer
Imports WELNONOFRW.FRW.TTTranslate
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrMgnt
Imports DAL_FAS.DAL
Imports OM_FAS.OM


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVSO
	Inherits System.Web.UI.Page

    'When adding deleting controls from the screen any change in the code has to be made here
#Region "Declarations"

#End Region

#Region "Private functions and procedures"

#Region "Initialize VO variabes"


#End Region

#Region "Functions And Procedures For Validate Buttons Click"

#Region "TOOLBAR EVENTS"

    ''' <summary>
    ''' Handles the Get Draft, History and Get Unauthorised toolbar actions, the Get-It jump box
    ''' that opens another screen, and the reading and showing of XML error messages for this page.
    ''' Several shared values tie the methods together. HdnPageQryStrVal holds the pipe-separated
    ''' menu id, screen id, menu path and access rights, which FnRetPageHdnVal reads by 1-based
    ''' position. ColnEntVar is an array of NAME/INNERTEXT collections that FnRtnColValue and
    ''' FnChangeColValues read and write, and StrRtnErrMsg is the ERRMSG XML that FnShowMsgPage
    ''' parses into a client-side dialog script. For each toolbar letter, the "evOprtnTag" value
    ''' decides between redirecting to StrAddPageName and running the matching Proc action in place,
    ''' and AsgnEntColintoStorage then AsgnDsfldsintoSession are called in that order in every
    ''' branch.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' The four parts of the hidden value are read by position, so for "M1|S7|Root|RW" this
            ' yields M1, S7, Root and RW; a missing part comes back as "".
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Only the letters G, H and U are acted on; any other toolbar value leaves this method
            ' without doing anything.
            If ToolTxt.Value.Trim = "G" Then
                ' The audit row is skipped when the call comes from the message dialog path, so a
                ' repeated action is not audited twice.
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' A "V" tag sends the user to the add page, and the session key screen id &
                ' "CALLED" records which action was asked for; any other tag runs the action on
                ' this page.
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False to Redirect does not end the response, so the method
                        ' returns normally; CHILD=YES is added only when this page is a child
                        ' page.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' The tag is changed before the Proc call and storage happens after it; the
                    ' same order is kept in all three branches.
                    FnChangeColValues("evOprtnTag", "G", False)
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H", False)
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If (FnRtnColValue("evOprtnTag") = "V") Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U", False)
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U", False)
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' A bare Throw rethrows the exception with its original stack trace.
            Throw
        End Try
    End Function
#End Region

#End Region

#Region "Functions And Procedures Click"

    ''' <summary>
    ''' Looks up the typed Get-It code for the current screen, user id and job role, and opens the
    ''' screen that the lookup returns.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim objCol As Collection
            Dim strGetIt As String
            Dim strmenu As String
            strGetIt = Request.Form("txtGetIt").ToUpper
            objCol = New Collection
            objCol = objUIFunctions.FnGetItCommon(strGetIt,
                                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 2),
                                                    Session("evUsrId"),
                                                    Session("evJobRole")
                                                  )
            ' No result from the lookup means no match, so focus goes back to the text box and
            ' nothing else changes.
            If (IsNothing(objCol)) Then
                'Data Not Found
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the integer form of True in Visual Basic, so this tests that the lookup found
            ' values.
            If objCol("HasValues") = -1 Then
                ' The hidden value is set to the target screen's four parts while the navigation
                ' is set up, then restored to the saved value at the end of this block.
                strmenu = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = objCol("MnuId") + "|"
                HdnPageQryStrVal.Value += objCol("ScreenId") + "|"
                HdnPageQryStrVal.Value += objCol("MenuPath") + "|"
                HdnPageQryStrVal.Value += objCol("AccessRights")
                ' The target screen's session entry joins acronym, type, mode and key fields with
                ' StrSeperator; for "AB", "N", "G" and "K1" it becomes AB, N, G and K1 with a
                ' separator between each.
                Session.Item(objCol("ScreenId") & "CALLED") = objCol("ScrAcronym") + StrSeperator
                Session.Item(objCol("ScreenId") & "CALLED") += objCol("ScrType") + StrSeperator
                Session.Item(objCol("ScreenId") & "CALLED") += objCol("Mode") + StrSeperator
                Session.Item(objCol("ScreenId") & "CALLED") += objCol("KeyFields")
                Session.Item(objCol("ScreenId") & "PrntTlBarAXN") = objCol("Mode")
                ' With more than one split part, EV and N screens open through a startup script in
                ' a new window, and EV also sets evScrType; every other case redirects.
                If objCol("SplitLength") > 1 Then
                    Select Case UCase(objCol("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", objCol("PageType"))
                        Case Else
                            Response.Redirect(objCol("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objCol("PageType"), False)
                End If
                HdnPageQryStrVal.Value = strmenu
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Common Functions"

    ''' <summary>
    ''' Each entry of ColnEntVar whose NAME matches is updated, not only the first, and a name with
    ''' no match changes nothing. There is no Nothing check here, so ColnEntVar must already be
    ''' filled.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim Mx As Integer
            Dim i As Integer
            Dim strPrevVal As Object

            Mx = UBound(ColnEntVar)
            For i = 0 To Mx
                If ColnEntVar(i)("NAME") = ItemName Then
                    strPrevVal = ColnEntVar(i)("INNERTEXT")
                    ' The value is removed and added again because a Collection item cannot be
                    ' replaced by key, and adding a key that still exists would throw.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ' With Append, the new text is joined after the old, so "A" followed by
                        ' "B" becomes "AB".
                        ColnEntVar(i).Add(strPrevVal + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next i
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches, or "" when nothing matches or
    ''' ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim Mx As Integer
            Dim i As Integer

            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                Mx = UBound(ColnEntVar)
                For i = 0 To Mx
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit Function
                    End If
                Next i
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Counts the child elements named MsgType under the ERRMSG root and returns True if there is
    ''' at least one; with none, the function ends and gives the default False.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As Xml.XmlDocument
            Dim RootNode As XmlNode
            XDoc = New XmlDocument
            ' Turning off the resolver stops the loader from fetching external DTDs or entities
            ' named in the message XML.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            RootNode = XDoc.SelectSingleNode("ERRMSG")
            Dim X As Integer
            ' A document whose root is not ERRMSG leaves RootNode as Nothing, so this line throws.
            X = RootNode.SelectNodes(MsgType).Count
            If X > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts from ERRMSG/MSGBOXSET into the three ByRef
    ''' arguments; a missing element throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim ElmctMsgBox As XmlElement
            ElmctMsgBox = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = ElmctMsgBox.Item("BTNTYPE").InnerText
            StrDefFocus = ElmctMsgBox.Item("DEFFOCUS").InnerText
            StrDefEvent = ElmctMsgBox.Item("DEFEVENT").InnerText
            ElmctMsgBox = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds the dialog script for StrRtnErrMsg. Button settings come from MSGBOXSET when it is
    ''' present, otherwise from defaults chosen by the action code.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim ScrTag As String
        Try
            Dim XDoc As Xml.XmlDocument
            Dim RootNode As XmlNode
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            RootNode = XDoc.SelectSingleNode("ERRMSG")
            Dim StrBtnType As String
            Dim StrDefFocus As String
            Dim StrDefEvent As String
            Dim StrCallBackTrxId As String
            Dim ScrType As String
            Dim Value As Object
            If RootNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                'When No entry given in table or error message is not confgured in coms then we go to Default
                Select Case Action
                    ' Plain actions get a single OK button with focus and default event on OK.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E, a business-rule exception adds the P038 resource text to
                        ' MSGVALUE and turns the dialog into yes/no, with focus on yes and default
                        ' event no.
                        Value = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If Value = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                    Case "CN"
                        ' For CN on a page with a child page, the P039 resource text becomes the
                        ' callback id passed as the last argument to FnDispMsg.
                        If blnHasChildPage Then
                            StrCallBackTrxId = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If

                End Select
            End If
            ' An E action with an empty message shows no dialog and reloads from the dataset
            ' instead, so ViewState is not updated on this path.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' The message and the callback id go through JavaScriptStringEncode so their
                ' quotes cannot end the script's string literals.
                ScrTag = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" + HttpUtility.JavaScriptStringEncode(StrCallBackTrxId) + "');"
                ' After a toolbar action, a Process message also calls FnAfterTBaction; the screen
                ' type comes from ViewState, or is Y for a page with a child page and N otherwise.
                If (AfterTbAction) And (FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process"))) Then
                    If Not Me.ViewState("ScrType") = Nothing Then
                        ScrType = CStr(Me.ViewState("ScrType"))
                    Else
                        If (blnHasChildPage) Then
                            ScrType = "Y"
                        Else
                            ScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(ScrType)
                    ScrTag = ScrTag + "FnAfterTBaction('" & Trim(ScrType) & "');"
                Else
                    If (FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations"))) Then
                        ' On a Validations message, ToolTxt goes back to the previous toolbar
                        ' action and the toolbar is rebuilt for the screen type.
                        ToolTxt.Value = CStr(Me.ViewState("PreTBAction"))
                        If Not Me.ViewState("ScrType") = Nothing Then
                            ScrType = CStr(Me.ViewState("ScrType"))
                        Else
                            If (blnHasChildPage) Then
                                ScrType = "Y"
                            Else
                                ScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(ScrType)
                        ScrTag = ScrTag + "objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
                    End If
                End If
                ScrTag = ScrTag + "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", ScrTag)
                ' The message shown is kept in ViewState for the next postback.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE text followed by value, so with
    ''' MSGVALUE "Err." and value " Continue?" it becomes "Err. Continue?". Value is written as
    ''' inner XML, so markup in it becomes nodes, and a missing tag throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim doc As Xml.XmlDocument
            doc = New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(XMLStr)
            Dim vNode As XmlElement
            vNode = doc.GetElementsByTagName(TagName).Item(0)
            vNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return doc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with this name, or "" if there is none; for
    ''' &lt;ERRMSG&gt;&lt;MSGVALUE&gt;Hi&lt;/MSGVALUE&gt;&lt;/ERRMSG&gt; it returns Hi.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim doc As Xml.XmlDocument
            doc = New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(Str)
            Dim vNodeList As XmlNodeList
            vNodeList = doc.GetElementsByTagName(TagName)
            If vNodeList.Count > 0 Then
                Return (vNodeList.Item(0).InnerXml)
            Else : Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Positions start at 1; a position above the number of parts returns "", and with
    ''' "10|20|Path|RW" position 5 gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArr(4) As String
            StrArr = Split(Value, "|")
            If StrArr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrArr(ForMenuOrScreenOrPathOrRights - 1)
            End If
            Return ""
        Catch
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
        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
