' Handles the toolbar's get-draft, history and unauthorised actions, navigation by a code typed
' into the txtGetIt field, and the client-side message box built from the XML error string
' StrRtnErrMsg. Two pieces of page state link the methods. HdnPageQryStrVal holds four
' pipe-separated parts that FnRetPageHdnVal reads by 1-based position and that are echoed back as
' MID, SCR, MPT and ACR in redirect URLs. ColnEntVar is an array of collections keyed NAME and
' INNERTEXT, and its "evOprtnTag" entry records the current operation; FnRtnColValue reads entries
' and FnChangeColValues rewrites them.
Imports WELNONOFRW.FRW
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

#Region "Button Functions"
    ''' <summary>
    ''' Acts only when ToolTxt holds "G", "H" or "U"; any other value does nothing. Each branch has
    ''' two paths. If the operation tag is currently "V", it records the action in Session under the
    ''' screen id plus "CALLED", sets the tag, stores page state and redirects to StrAddPageName.
    ''' Otherwise it sets the tag and runs the matching procedure in place. blnFrmShowMsg suppresses
    ''' the audit row.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim strMID, strScrID, strACR As String
            ' Positions 1 to 4 of the hidden value map to the MID, SCR, MPT and ACR query
            ' parameters used in the redirects below.
            strMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMPT As String
            StrMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then
                'For Audit Trail
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If


                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrID & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage runs, so the stored state
                    ' already carries the new operation when the add page loads.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' Passing False keeps the response running instead of ending it, so
                        ' control returns through the Try block normally. Child pages add
                        ' CHILD=YES to the same URL.
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' The tag is set before ProcGetDraftAction runs, and state is stored only
                    ' after the procedure has finished.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                'For Audit Trail
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrID & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                'For Audit Trail
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(strScrID & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strACR & "&MID=" & strMID & "&SCR=" & strScrID & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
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
    ''' <summary>
    ''' Upper-cases the typed code and asks FnGetItCommon to resolve it for this screen, user and
    ''' job role. Nothing returned puts focus back on the field. On a hit it fills Session entries
    ''' for the target screen, then either registers a new-window script or redirects.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strValue, StrScrId As String
            Dim strHdnPageQryStrVal As String
            strValue = Request.Form("txtGetIt").ToUpper()
            Dim coll As New Collection
            coll = objUIFunctions.FnGetItCommon(strValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(coll) Then SetFocus("txtGetIt") : Exit Function
            Session("BtnTriggered") = "btnGetIt"
            If coll("HasValues") = True Then
                strHdnPageQryStrVal = HdnPageQryStrVal.Value
                ' Temporarily replaces the hidden value with the target's four parts, e.g.
                ' "MnuId|ScreenId|MenuPath|AccessRights" built from the returned collection.
                HdnPageQryStrVal.Value = coll("MnuId") + "|"
                HdnPageQryStrVal.Value += coll("ScreenId") + "|"
                HdnPageQryStrVal.Value += coll("MenuPath") + "|"
                HdnPageQryStrVal.Value += coll("AccessRights")
                ' The CALLED entry joins acronym, screen type, mode and key fields with
                ' StrSeperator, and PrntTlBarAXN holds the mode on its own.
                Session.Item(coll("ScreenId") & "CALLED") = coll("ScrAcronym") + StrSeperator
                Session.Item(coll("ScreenId") & "CALLED") += coll("ScrType") + StrSeperator
                Session.Item(coll("ScreenId") & "CALLED") += coll("Mode") + StrSeperator
                Session.Item(coll("ScreenId") & "CALLED") += coll("KeyFields")
                Session.Item(coll("ScreenId") & "PrntTlBarAXN") = coll("Mode")
                ' New-window scripts are used only when SplitLength exceeds 1 and the type is "EV"
                ' or "N", compared case-insensitively. Every other case redirects in the same
                ' window.
                If coll("SplitLength") > 1 Then
                    If UCase(coll("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", coll("PageType"))
                    ElseIf UCase(coll("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", coll("PageType"))
                    Else
                        Response.Redirect(coll("PageType"), False)
                    End If
                Else
                    Response.Redirect(coll("PageType"), False)
                End If
                ' Restores the saved hidden value, so only the target's Session entries keep the
                ' new screen's details.
                HdnPageQryStrVal.Value = strHdnPageQryStrVal
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Every entry whose NAME matches is updated, not just the first. With Append, the new text is
    ''' added after the old one, e.g. "AB" plus "C" gives "ABC". No match leaves the array
    ''' unchanged.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim x, y As Integer
            Dim strInnerText As Object
            y = UBound(ColnEntVar)
            For x = 0 To y
                If ColnEntVar(x)("NAME") = ItemName Then
                    strInnerText = ColnEntVar(x)("INNERTEXT")
                    ' A VB Collection item cannot be reassigned, so INNERTEXT is removed and
                    ' re-added under the same key.
                    ColnEntVar(x).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(x).Add(strInnerText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(x).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns the INNERTEXT of the first matching entry. It returns "" when there is no match or
    ''' ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim x, y As Integer
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                y = UBound(ColnEntVar)
                For x = 0 To y
                    If ColnEntVar(x)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(x)("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function


#End Region


#Region "Functions to show message"
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim Xmlnod As System.Xml.XmlNode
        Dim Count As Integer
        Try
            Dim Xdoc As New System.Xml.XmlDocument
            ' The string is parsed again on every call; malformed XML throws and is rethrown to
            ' the caller.
            Xdoc.LoadXml(StrXML)
            Xmlnod = Xdoc.SelectSingleNode("ERRMSG")
            ' XPath names are case-sensitive; the message's type nodes are upper case, so callers upper-case the type only.
            ' Returns False when no node of that type exists under ERRMSG.
            Count = Xmlnod.SelectNodes(MsgType).Count
            If Count > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Copies the text of BTNTYPE, DEFFOCUS and DEFEVENT under ERRMSG/MSGBOXSET into the ByRef
    ''' arguments. A missing child element makes the indexer return Nothing, so reading InnerText
    ''' throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim EleMsgBox As System.Xml.XmlElement
            EleMsgBox = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = EleMsgBox("BTNTYPE").InnerText
            StrDefFocus = EleMsgBox("DEFFOCUS").InnerText
            StrDefEvent = EleMsgBox("DEFEVENT").InnerText
            EleMsgBox = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' A MSGBOXSET node inside the message overrides the defaults chosen by Action. Actions not
    ''' listed in the Select leave the button strings as Nothing, which concatenate as empty text in
    ''' the script.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim Xnod As System.Xml.XmlNode
            Dim StrDefFocus, StrDefEvent, StrCancel As String
            Dim StrMsg, StrBtnType As String
            Dim Xdoc As New System.Xml.XmlDocument
            Dim TbAction As String
            Xdoc.LoadXml(StrRtnErrMsg)
            Xnod = Xdoc.SelectSingleNode("ERRMSG")
            If Xnod.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(Xdoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", _
                         "N", "M", "R", _
                         "H", _
                         "G", _
                         "U", _
                         "PB", "Z", _
                         "AP", _
                         "P"

                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"

                    Case "C", "A", "E"

                        ' For C, A and E, business-rule exceptions append resource text P038 to
                        ' MSGVALUE and ask yes/no, with focus on yes and no as the default event.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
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
                        ' StrCancel is filled only here, for a cancel action on a page that has a
                        ' child page. It stays Nothing otherwise and is passed as an empty
                        ' argument.
                        If blnHasChildPage Then
                            StrCancel = objTdll.FNReadResource("P039", strlang, "MSG")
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

            ' An edit action whose message has no MSGVALUE shows no box; the page reloads its
            ' fields through FnRetriveFromDs and stops.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            End If

            ' JavaScriptStringEncode escapes quotes and line breaks, so the XML can sit inside a
            ' single-quoted script literal.
            StrMsg = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & _
                    StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(StrCancel) & "');"
            ' A PROCESS message after a toolbar action calls FnAfterTBaction. A VALIDATIONS
            ' message instead restores the previous toolbar action and rebuilds the toolbar. In
            ' both cases the mode comes from ViewState "ScrType" if set, otherwise "Y" with a
            ' child page, otherwise "N".
            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                If Me.ViewState("ScrType") <> Nothing Then
                    TbAction = Me.ViewState("ScrType")
                ElseIf blnHasChildPage Then
                    TbAction = "Y"
                Else
                    TbAction = "N"
                End If
                HdnScrType.Value = Trim(TbAction)
                StrMsg += "FnAfterTBaction('" & Trim(TbAction) & "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                ToolTxt.Value = Me.ViewState("PreTBAction")
                If Me.ViewState("ScrType") <> Nothing Then
                    TbAction = Me.ViewState("ScrType")
                ElseIf blnHasChildPage Then
                    TbAction = "Y"
                Else
                    TbAction = "N"
                End If
                HdnScrType.Value = Trim(TbAction)
                StrMsg += "objTB.Build('" & Trim(TbAction) & "');objTB.fnChangeTBBtn('" & Trim(TbAction) & "');"

            End If
            StrMsg += "</SCRIPT>"

            ' The message is kept in ViewState so it remains available on the next postback.
            RegisterStartupScript("ErrorMsg", StrMsg)
            Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first TagName element's InnerXml to the current MSGVALUE content followed by value,
    ''' then returns the re-serialised document. Because InnerXml is assigned, value is parsed as
    ''' markup rather than escaped text.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim eleMsgValue As Xml.XmlElement
            Dim XDoc As New Xml.XmlDocument
            XDoc.LoadXml(XMLStr)
            eleMsgValue = XDoc.GetElementsByTagName(TagName).Item(0)
            eleMsgValue.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Searches the whole document and returns the first match's inner markup, or "" if the tag is
    ''' absent.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New Xml.XmlDocument
            XDoc.LoadXml(Str)
            Dim XNodList As Xml.XmlNodeList
            XNodList = XDoc.GetElementsByTagName(TagName)
            If XNodList.Count > 0 Then
                Return XNodList.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "PageQryStrVal"
    ''' <summary>
    ''' Position is 1-based: for "A|B|C|D", position 2 returns "B", and position 5 returns ""
    ''' because the split yields only four parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArr(4) As String
            StrArr = Split(Value, "|")
            If StrArr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "History/Unauthorised"
    ''' <summary>
    ''' Passes the session's UNQID along with the screen id and key fields, and returns whatever
    ''' objUIFunctions produces.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
