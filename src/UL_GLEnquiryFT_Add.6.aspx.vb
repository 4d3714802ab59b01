#Region " Imports "

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTAuditTrail
Imports System.Xml
Imports TTSelector.DAL_TTSelector


#End Region
Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page


#Region "Private Functions"

#Region "FnGHUToolBarAction"

    ''' <summary>
    ''' Only the toolbar code in ToolTxt picks the branch: G, H or U. Each branch first writes an
    ''' audit row, except when blnFrmShowMsg is True. If the current operation tag in ColnEntVar is
    ''' "V", it saves state and redirects to StrAddPageName. Otherwise it runs the matching action
    ''' on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' HdnPageQryStrVal holds "menu|screen|path|rights", and positions 1 to 4 are read
            ' through FnRetPageHdnVal. For example, "M1|S2|P3|R4" gives StrScrId "S2". The
            ' redirects send these four values back as MID, SCR, MPT and ACR.
            Dim StrMnuId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            Dim StrMptId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            Dim StrAcrId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then

                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetDraft")

                ' In view mode the chosen letter is stored under the screen id plus "CALLED", and
                ' the tag is switched. Entity and dataset state are then saved to storage and
                ' session before leaving, so the redirected request can find them there.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False to Response.Redirect does not end the response, so this
                        ' method and the rest of the request keep running. CHILD=YES is added only
                        ' when IsChildPage is True.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId, False)
                    End If
                Else
                    ' Outside view mode the page stays put. The tag is changed before
                    ' ProcGetDraftAction runs, and storage is written after it, so the saved
                    ' values include whatever the action produced.
                    FnChangeColValues("evOprtnTag", "G")
                    Call ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If


            ElseIf ToolTxt.Value.Trim = "H" Then

                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "History")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    Call ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then

                ' This is the same pattern as the G and H branches, here for the unauthorised
                ' list, which is served by ProcGetUnauthorised.
                If Not blnFrmShowMsg Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcrId & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMptId, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#End Region

#Region "FnGetIt"

    ''' <summary>
    ''' The text typed into txtGetIt, upper-cased, is resolved by FnGetItCommon using this page's
    ''' screen id, the user and the job role. A Nothing result puts focus back on the box. A result
    ''' with HasValues 0 changes nothing further.
    ''' </summary>
    Private Function FnGetIt()
        Try

            Dim StrGetIt As String = Request.Form("txtGetIt").ToUpper
            Dim ClnGetIt As New Collection
            ClnGetIt = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(ClnGetIt) Then
                SetFocus("txtGetIt")
            Else
                Session("BtnTriggered") = "btnGetIt"
                If ClnGetIt("HasValues") = -1 Then    '-1 - for valid ID is entered , 0 - for invalid input entered
                    ' The hidden field is loaded with the target screen's ids while navigation is
                    ' set up, then restored from StrPrevNVigHdnVal. When the target opens in a new
                    ' window, this page then renders with its own menu|screen|path|rights again.
                    Dim StrPrevNVigHdnVal As String = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = ClnGetIt("MnuId") + "|"
                    HdnPageQryStrVal.Value += ClnGetIt("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ClnGetIt("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ClnGetIt("AccessRights")
                    ' The "CALLED" session entry for the target screen is built as acronym, screen
                    ' type, mode and key fields joined by StrSeperator. The mode is also stored
                    ' separately under the screen id plus "PrntTlBarAXN".
                    Session.Item(ClnGetIt("ScreenId") & "CALLED") = ClnGetIt("ScrAcronym") + StrSeperator
                    Session.Item(ClnGetIt("ScreenId") & "CALLED") += ClnGetIt("ScrType") + StrSeperator
                    Session.Item(ClnGetIt("ScreenId") & "CALLED") += ClnGetIt("Mode") + StrSeperator
                    Session.Item(ClnGetIt("ScreenId") & "CALLED") += ClnGetIt("KeyFields")
                    Session(ClnGetIt("ScreenId") & "PrntTlBarAXN") = ClnGetIt("Mode")
                    ' When SplitLength is above 1, types EV and N open PageType in a new window
                    ' through a startup script, and only EV also sets evScrType. Every other type,
                    ' and any SplitLength of 1 or less, redirects in the same window.
                    If ClnGetIt("SplitLength") > 1 Then
                        Select Case UCase(ClnGetIt("ScrType"))
                            Case "EV" 'New Window
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ClnGetIt("PageType"))
                            Case "N" 'New Window
                                RegisterStartupScript("OpenNewWindow", ClnGetIt("PageType"))
                            Case Else
                                Response.Redirect(ClnGetIt("PageType"), False)
                        End Select
                    Else
                        'open in the same window
                        Response.Redirect(ClnGetIt("PageType"), False)
                    End If
                    Me.HdnPageQryStrVal.Value = StrPrevNVigHdnVal
                End If
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnChangeColValues"

    ''' <summary>
    ''' ColnEntVar is an array of Collections, each keyed by NAME and INNERTEXT. A Collection item
    ''' cannot be replaced in place, so INNERTEXT is removed and added again. Every entry with a
    ''' matching NAME is updated, because the loop has no Exit For. The function assumes ColnEntVar
    ''' is set.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)

        Try

            Dim StrInnerText As Object
            Dim UB As Integer = UBound(ColnEntVar) '#UB - Upper Bound
            For LIC As Integer = 0 To UB '#LIC - Local introduced Counter
                If ColnEntVar(LIC)("NAME") = ItemName Then
                    StrInnerText = ColnEntVar(LIC)("INNERTEXT")
                    ColnEntVar(LIC).Remove("INNERTEXT")
                    ' With Append, the new text follows the old. For example, an existing "AB"
                    ' with ItemValue "C" becomes "ABC".
                    If Append Then
                        ColnEntVar(LIC).Add(StrInnerText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(LIC).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FnRtnColValue"

    ''' <summary>
    ''' The function returns the INNERTEXT of the first entry whose NAME matches. It returns "" when
    ''' ColnEntVar is Nothing or when no NAME matches. Callers test the result against "V" to detect
    ''' view mode.
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try

            Dim StrInnerText As String = ""

            If Not IsNothing(ColnEntVar) Then

                Dim UB As Integer = UBound(ColnEntVar) '#UB - Upper Bound
                For LIC As Integer = 0 To UB '#LIC - Local introduced Counter
                    If ColnEntVar(LIC)("NAME") = ItemName Then
                        StrInnerText = ColnEntVar(LIC)("INNERTEXT")
                        Exit For
                    End If
                Next

            End If

            Return StrInnerText

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnIsMsgTypeExist"

    ''' <summary>
    ''' The function counts the direct children of the root ERRMSG element whose name equals
    ''' MsgType. XML names are case-sensitive, so callers pass upper-cased names. When the count is
    ''' zero, the function ends without a Return and yields the default False. A document without an
    ''' ERRMSG root leaves XMsgNode as Nothing, and the resulting exception is rethrown.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New XmlDocument() 'Declare an instance of the Microsoft XML Document
            Dim XMsgNode, XMsgNodeList As XmlNode
            Dim IntCount As Integer
            XDoc.LoadXml(StrXML) 'Loading the XML Document with the inner text
            XMsgNode = XDoc.SelectSingleNode("ERRMSG")
            IntCount = XMsgNode.SelectNodes(MsgType).Count
            If IntCount > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FnMsgBoxSettings"

    ''' <summary>
    ''' The button type, default focus and default event are read from ERRMSG/MSGBOXSET into the
    ''' caller's ByRef variables. Any of the three child elements being absent raises an error on
    ''' InnerText.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XMsgBoxSetting As XmlElement
            XMsgBoxSetting = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XMsgBoxSetting("BTNTYPE").InnerText
            StrDefFocus = XMsgBoxSetting("DEFFOCUS").InnerText
            StrDefEvent = XMsgBoxSetting("DEFEVENT").InnerText
            XMsgBoxSetting = Nothing
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Fn ShowMessage Page"

    ''' <summary>
    ''' A client-side message box is built from StrRtnErrMsg. Button settings come from MSGBOXSET
    ''' when it is present; otherwise they depend on Action. A yes/no question is used only for C, A
    ''' or E when BREXCEPTIONS messages exist. Any Action not listed leaves the settings unassigned.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim StrScript As String
            Dim StrBtnType, StrDefEvent, StrDefFocus As String
            Dim XDoc As New XmlDocument() 'Declare an instance of the Microsoft XML Document
            XDoc.LoadXml(StrRtnErrMsg)
            Dim XMsgNode As XmlNode
            XMsgNode = XDoc.SelectSingleNode("ERRMSG")
            Dim ErrActionType As String
            'Setting the msg box settings
            If XMsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                Call FnMsgBoxSettings(XDoc, StrBtnType, StrDefEvent, StrDefFocus) 'Here objects are passed by reference
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "CN", "AP"
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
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

            ' An edit action whose MSGVALUE is empty shows no box; it calls FnRetriveFromDs
            ' instead.
            If (Action = "E") And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then
                Call FnRetriveFromDs()
            Else
                'Script to call the showmsg box condition
                StrScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrDefEvent) & "','" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "');"
                ' After a toolbar action, PROCESS messages call FnAfterTBaction. Otherwise,
                ' VALIDATIONS messages restore ToolTxt from the PreTBAction value in ViewState and
                ' rebuild the toolbar. In both cases the screen type comes from ViewState, else
                ' "Y" when blnHasChildPage is True, else "N".
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    Dim StrScrType As String
                    ' In VB an empty string compares equal to Nothing, so a stored "" also falls
                    ' through to the child-page test.
                    If Me.ViewState.Item("ScrType") <> Nothing Then
                        StrScrType = Me.ViewState.Item("ScrType")
                    ElseIf blnHasChildPage Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                    Me.HdnScrType.Value = Trim(StrScrType)
                    StrScript += "FnAfterTBaction('" & Trim(StrScrType) & "');"
                Else
                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        ToolTxt.Value = Me.ViewState.Item("PreTBAction")
                        Dim StrScrType As String
                        If Me.ViewState.Item("ScrType") <> Nothing Then
                            StrScrType = Me.ViewState.Item("ScrType")
                        ElseIf blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                        Me.HdnScrType.Value = Trim(StrScrType)
                        StrScript += "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                    End If
                End If
                StrScript += "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The final message text, including any appended question, is kept in ViewState
                ' for the next postback.
                Me.ViewState.Item("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnSetTagValue"

    'This Function os to set a node value
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        ' The first element named TagName anywhere in the document gets the current MSGVALUE text
        ' with value appended, whatever TagName is. With the only call shown, "Limit exceeded"
        ' becomes "Limit exceeded Do You Want to Continue? ". InnerXml is assigned, so the new
        ' text is parsed as markup, and the whole document is returned serialised.
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(XMLStr) 'Loading the XML Document with the inner text
            Dim Xelement As XmlElement
            Xelement = CType(XDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            Xelement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XDoc.InnerXml()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnGetTagValue"

    'This is to Get a node value
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        ' The function returns the InnerXml of the first element named TagName at any depth, so
        ' child markup is included. It returns "" when no such element exists.
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(Str) 'Loading the XML Document with the inner text
            Dim XnodeList As XmlNodeList
            XnodeList = XDoc.GetElementsByTagName(TagName)
            If XnodeList.Count > 0 Then
                Return XnodeList(0).InnerXml
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FUNCTION FOR RETURNING TAB DELIMITERS FROM THE PAGE HDN VALUES"

    ''' <summary>
    ''' The position argument is 1-based. For example, "M|S|P" split on "|" has three parts, so
    ''' asking for position 3 returns "P" and position 4 returns "". Positions below 1 index outside
    ''' the array and raise an error.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrPageHdnVals(4) As String
            StrPageHdnVals = Split(Value, "|", , CompareMethod.Binary)
            If StrPageHdnVals.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrPageHdnVals(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnGetUnAuthorizedId"

    ''' <summary>
    ''' The session's UNQID is passed along with the screen id and key fields.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session.Item("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FnInitScrSessions"

    ''' <summary>
    ''' The hidden field is rebuilt part by part. Each non-empty query-string value wins; otherwise
    ''' the part is taken from the same position in the old value. For example, an old value of
    ''' "M1|S1|P1|R1" with only SCR=S9 in the query string becomes "M1|S9|P1|R1".
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is copied first because the field is overwritten piece by piece below.
            Dim StrPageHdnVals As String = Me.HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                Me.HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                Me.HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnVals, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVals, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVals, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                Me.HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                Me.HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVals, 4)
            End If
            ' HdnStrTag is updated only when the rights part is non-empty; otherwise it keeps its
            ' earlier value.
            If FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) <> "" Then Me.HdnStrTag.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
