Imports System.Xml
Imports WELNONOFRW.FRW
Imports OM_FAS
Imports DAL_FAS


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPV
    Inherits System.Web.UI.Page

#Region " Control Events "
    ''' <summary>
    ''' Runs the Get Draft (G), History (H) and Get Unauthorised (U) toolbar actions, choosing the
    ''' action from the ToolTxt hidden field rather than from the Action argument. In view mode
    ''' (evOprtnTag "V") it records the action in session, saves page state and redirects to the add
    ''' page so that page performs it. In any other mode it runs the matching Proc routine in place
    ''' and then saves state.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) As Object
        Try
            ' HdnPageQryStrVal holds menu id, screen id, menu path and access rights joined by
            ' "|", the same layout FnGetIt builds, so positions 1 to 4 pick those parts.
            Dim StrPrntMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' Any trimmed value other than G, H or U matches no case, and the method does nothing.
            Select Case ToolTxt.Value.Trim
                Case "G"
                    ' The audit row is written only when blnFrmShowMsg is False, so callers that
                    ' pass True run the action without logging it.
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        ' The action letter is kept in session under the screen id plus "CALLED",
                        ' so it survives the redirect.
                        Session.Add(StrScrId & "CALLED", "G")
                        ' The tag must be changed before AsgnEntColintoStorage runs, or the stored
                        ' state would still carry "V".
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Passing False to Redirect does not end the response, so execution
                            ' returns here and the page lifecycle continues. Child pages get the
                            ' extra CHILD=YES parameter.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "G")
                        ' Here the draft is fetched in place, and storage is written only after it
                        ' loads, so the saved state holds the loaded values.
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "H"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ' Same in-place pattern as the draft branch, using the history loader.
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                Case "U"
                    If blnFrmShowMsg = False Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", CType(Session("evUsrId"), String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrPrntMID & "&SCR=" & StrScrId & "&MPT=" & StrMPT & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ' Same in-place pattern, using the unauthorised-record loader.
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
            End Select
        Catch
            ' Exceptions are rethrown with their stack intact. Nothing is handled here.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Handles the "Get It" box. The typed code is upper-cased and resolved through FnGetItCommon,
    ''' using this page's screen id and the user's id and job role. A Nothing result puts focus back
    ''' in the box. A result whose HasValues is -1 prepares session data for the target screen, then
    ''' opens it in a new window or redirects to it.
    ''' </summary>
    Private Function FnGetIt() As Object
        Try
            Dim Cldstr As String
            Dim Colnresult As Collection
            Cldstr = Request.Form("txtGetIt").ToUpper
            Colnresult = New Collection
            Colnresult = objUIFunctions.FnGetItCommon(Cldstr, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            If IsNothing(Colnresult) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            If Colnresult("HasValues") = -1 Then
                ' The current hidden value is saved here and restored at the end, so this page
                ' keeps its own menu, screen, path and rights after the temporary overwrite below.
                Dim HdnValue As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Colnresult("MnuId") + "|"
                HdnPageQryStrVal.Value += Colnresult("ScreenId") + "|"
                HdnPageQryStrVal.Value += Colnresult("MenuPath") + "|"
                HdnPageQryStrVal.Value += Colnresult("AccessRights")
                ' The target's CALLED entry holds four parts joined by StrSeperator. For example,
                ' acronym "ABC", type "N", mode "V" and keys "K1" become ABC, N, V, K1 with the
                ' separator between them. G/H/U store only a single letter under the same kind of
                ' key.
                Session.Item(Colnresult("ScreenId") & "CALLED") = Colnresult("ScrAcronym") + StrSeperator
                Session.Item(Colnresult("ScreenId") & "CALLED") += Colnresult("ScrType") + StrSeperator
                Session.Item(Colnresult("ScreenId") & "CALLED") += Colnresult("Mode") + StrSeperator
                Session.Item(Colnresult("ScreenId") & "CALLED") += Colnresult("KeyFields")
                ' The mode alone is also kept under the target screen's PrntTlBarAXN key.
                Session.Item(Colnresult("ScreenId") & "PrntTlBarAXN") = Colnresult("Mode")
                ' If SplitLength is 1 or less, or the screen type is not EV or N, PageType is used
                ' as a redirect URL. For EV and N it is instead registered as the OpenNewWindow
                ' startup script.
                If Colnresult("SplitLength") > 1 Then
                    Select Case UCase(Colnresult("ScrType"))
                        Case "EV" 'FOR EVENT SCREENS LIKE FAD AND USD
                            Session("evScrType") = "EV"
                            'store the current screen type into session ,so that methods names.that are assoc
                            'with screen events can put the screen type in object type variables so that based 
                            'on the screen type common actions.changes in screen layout and values assignment
                            'can happen accordingly.
                            RegisterStartupScript("OpenNewWindow", CType(Colnresult("PageType"), String))
                        Case "N" 'FOR NOT EVENT SCREENS LIKE FA001 AND ML001
                            RegisterStartupScript("OpenNewWindow", CType(Colnresult("PageType"), String))
                        Case Else
                            Response.Redirect(CStr(Colnresult("PageType")), False)
                    End Select
                Else
                    Response.Redirect(CStr(Colnresult("PageType")), False)
                End If
                HdnPageQryStrVal.Value = HdnValue
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Walks every entry of ColnEntVar and rewrites INNERTEXT on each entry whose NAME matches, so
    ''' duplicates are all updated. There is no Nothing check, so ColnEntVar must be loaded first.
    ''' With Append set, the new text is added after the old; for example "AB" plus "C" gives "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) As Object
        Try
            Dim StgVar As Object
            For intCnt As Integer = 0 To UBound(ColnEntVar, 1)
                If ColnEntVar(intCnt)("NAME") = ItemName Then
                    StgVar = ColnEntVar(intCnt)("INNERTEXT")
                    ' A Collection item cannot be assigned by key, so the value is removed and
                    ' re-added. The item moves to the end of that collection, but lookups are by
                    ' key, so this is harmless.
                    ColnEntVar(intCnt).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intCnt).Add(StgVar + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when ColnEntVar
    ''' is Nothing or no entry matches, so callers cannot tell a missing name from an empty value.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                For intCnt As Integer = 0 To UBound(ColnEntVar, 1)
                    If ColnEntVar(intCnt)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intCnt)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "ErrorMsgHandling"
    ''' <summary>
    ''' Parses the message XML and counts the child elements of the ERRMSG root named MsgType. The
    ''' result stays False (the default) when there are none. If the XML has no ERRMSG root, XnRoot
    ''' is Nothing and the call throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim Doc As XmlDocument
        Dim XnRoot As XmlNode
        Dim iCount As Integer
        Try
            Doc = New XmlDocument
            ' With no resolver, external DTDs and entities in the message XML are not fetched.
            Doc.XmlResolver = Nothing
            Doc.LoadXml(StrXML)
            XnRoot = Doc.SelectSingleNode("ERRMSG")
            iCount = XnRoot.SelectNodes(MsgType).Count
            If iCount > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts under ERRMSG/MSGBOXSET into the second,
    ''' third and fourth ByRef arguments, in that order. If any of these elements is missing, the
    ''' call throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim XMLEle As XmlElement
        Try
            XMLEle = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XMLEle("BTNTYPE").InnerText
            StrDefFocus = XMLEle("DEFFOCUS").InnerText
            StrDefEvent = XMLEle("DEFEVENT").InnerText
            XMLEle = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Turns the XML in StrRtnErrMsg into a client-side FnDispMsg call. Button type, default event
    ''' and focus come from MSGBOXSET when present, or else from the action code. Process messages
    ''' after a toolbar action, or Validations messages, append further toolbar script. The script
    ''' is registered and the message kept in ViewState. An Execute action with an empty MSGVALUE
    ''' instead reloads data and shows nothing.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim XNode As XmlNode
        Dim StrMsgScript As String
        Dim StrBtnType As String
        Dim StrDefEvent As String
        Dim StrDefFocus As String
        Dim StrScrType As String
        Dim StrTB_Btn As String
        Dim blnMsgTag As Boolean
        Try
            Dim xDoc As XmlDocument = New XmlDocument()
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(StrRtnErrMsg)
            XNode = xDoc.SelectSingleNode("ERRMSG")
            If XNode.SelectNodes("MSGBOXSET").Count > 0 Then 'will execute if stmtevent etc., got validated and had set the msgboxset for 0099 or 0100 type msgs.if msgboxset did not exist the below conditions will set the default msgboxset
                FnMsgBoxSettings(xDoc, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action 'enters here from server validations or for displaying the records in this page
                    ' Actions that only inform the user get a single OK button.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" 'fresh, open, delete, new, modify, revert, history, draft, unauthorised, posting begun, gateway, approve, presubsidy
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E" 'Create,Authorize,execute
                        ' When business-rule exceptions are present, the P038 resource text is
                        ' added after the message and the user gets a Yes/No choice, defaulting to
                        ' Yes with focus on No.
                        blnMsgTag = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If blnMsgTag Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                    Case "CN"
                        ' With a child page, the P039 text is passed as FnDispMsg's last argument
                        ' and a Yes/No box is used. Actions not listed leave all three settings
                        ' unset, and these then enter the script as empty strings.
                        If blnHasChildPage Then
                            StrTB_Btn = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If

            ' Exit Function here skips both the script registration and the ViewState save below.
            If (Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "") Then 'will execute if form is Queried after execute action
                FnRetriveFromDs()
                Exit Function
            Else
                ' The message and button text are JavaScript-encoded, so quotes inside them cannot
                ' end the single-quoted literals.
                StrMsgScript = "<SCRIPT language='javascript'>" + "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefEvent & "','" & StrDefFocus & "','" & HttpUtility.JavaScriptStringEncode(StrTB_Btn) & "');"
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    ' A screen type saved in ViewState takes priority. Otherwise it is "Y" when
                    ' the page has a child page and "N" when it does not.
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = CType(ViewState("ScrType"), String)
                    Else
                        If blnHasChildPage Then
                            StrScrType = "Y"
                        Else
                            StrScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrType)
                    StrMsgScript += "FnAfterTBaction('" & Trim(StrScrType) & "');"
                Else
                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                        ' On validation errors, the toolbar value is set back to the previous
                        ' action from ViewState, and the toolbar is rebuilt for the screen type.
                        ToolTxt.Value = CType(ViewState("PreTBAction"), String)
                        If ViewState("ScrType") <> Nothing Then
                            StrScrType = CType(ViewState("ScrType"), String)
                        Else
                            If blnHasChildPage Then
                                StrScrType = "Y"
                            Else
                                StrScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrType)
                        StrMsgScript += "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                    End If
                End If
            End If
            StrMsgScript += "</SCRIPT>"
            RegisterStartupScript("ErrorMsg", StrMsgScript)
            ' The final message, including any text appended above, is kept for the next postback.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first element named TagName, anywhere in the document, to MSGVALUE's current inner
    ''' XML followed by value. The only caller passes MSGVALUE, so the effect is an append. Value is
    ''' parsed as markup, so it must be a well-formed fragment, and a missing tag makes the call
    ''' throw.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(XMLStr)
            Dim elem As XmlElement = CType(xmlDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
            elem.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = xmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first element with that name at any depth, or "" if there is
    ''' none. Entities stay escaped; for example, a MSGVALUE of a &amp;amp; b returns "a &amp;amp;
    ''' b".
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xmlDoc As XmlDocument
            xmlDoc = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            Dim nodelist As XmlNodeList
            xmlDoc.LoadXml(Str)
            nodelist = xmlDoc.GetElementsByTagName(TagName)
            If nodelist.Count > 0 Then
                FnGetTagValue = nodelist.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The position is 1-based over the "|"-split parts. For "M1|S2|P|R", position 2 gives "S2",
    ''' while position 5 gives "" because only four parts exist. Position 0 or below indexes out of
    ''' range and throws.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArr(4) As String
            StrArr = Split(Value, "|")
            If StrArr.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrArr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "UnAuthorization"

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        'will return an empty string in element 0 if there is no unauthorized
        ' record.
        Try
            ' The session's UNQID is passed with the screen id and key fields, and any error is
            ' rethrown unchanged.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

#End Region
End Class
End Namespace
