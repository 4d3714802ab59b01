#Region "Imports"
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Resources
Imports System.Xml
Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONO.FRW.RsrcMgr
#End Region

Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page


#Region "GHU"
    ''' <summary>
    ''' Handles the G, H and U toolbar codes held in ToolTxt, and does nothing for any other code.
    ''' When the current operation tag is "V", the request is recorded and the page redirects to
    ''' StrAddPageName. In any other mode, the matching procedure runs in place. In both cases the
    ''' changed tag is persisted through AsgnEntColintoStorage and AsgnDsfldsintoSession.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenu, StrScreen, StrMnuPath, StrAcr As String

            ' HdnPageQryStrVal holds pipe-delimited menu, screen, path and rights values, and
            ' FnRetPageHdnVal picks one by its 1-based position.
            StrMenu = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            StrScreen = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr)

            If ToolTxt.Value.Trim = "G" Then
                ' The audit row is skipped when blnFrmShowMsg is True, so re-entering from the
                ' message flow does not log the same request twice.
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The requested code is stored under a screen-specific key, "<screen>CALLED",
                    ' before the page is left.
                    Session.Add(StrScreen & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    ' The tag change comes before the storage calls, so the persisted collection
                    ' already carries the new tag.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        ' The second argument False does not end the response, so execution
                        ' returns here and continues. The query string is rebuilt from the same
                        ' four hidden values, plus CHILD=YES for a child page.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' The tag is set before ProcGetDraftAction runs and is stored after it
                    ' returns, so the saved state includes whatever that procedure changed.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then
                ' Same pattern as the G branch, but it writes a "History" audit row.
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Now.Date, Global_asax.DateFormat), "History")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreen & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                ' Same pattern as the G branch, but it writes a "GetUnauthorised" audit row.
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScreen & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenu & "&SCR=" & StrScreen & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If
        Catch
            ' A bare Throw rethrows the exception and keeps its original stack trace.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resolves the upper-cased txtGetIt entry to a target screen through FnGetItCommon. If the
    ''' lookup returns Nothing, focus goes back to the box and nothing else happens.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim OutDs As Collection
            Dim StrValue As String = Request.Form("txtGetIt").ToUpper
            OutDs = New Collection
            OutDs = objUIFunctions.FnGetItCommon(StrValue, FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(OutDs) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the numeric value of True in VB.
            If OutDs("HasValues") = -1 Then
                Dim StrPrvHdnVal As String = HdnPageQryStrVal.Value
                ' Example: MnuId 10, ScreenId S1, MenuPath P and AccessRights RW give
                ' "10|S1|P|RW".
                HdnPageQryStrVal.Value = OutDs("MnuId") + "|"
                HdnPageQryStrVal.Value += OutDs("ScreenId") + "|"
                HdnPageQryStrVal.Value += OutDs("MenuPath") + "|"
                HdnPageQryStrVal.Value += OutDs("AccessRights")
                ' The target's acronym, type, mode and key fields are joined with StrSeperator
                ' under "<ScreenId>CALLED".
                Session.Item(OutDs("ScreenId") & "CALLED") = OutDs("ScrAcronym") + StrSeperator
                Session.Item(OutDs("ScreenId") & "CALLED") += OutDs("ScrType") + StrSeperator
                Session.Item(OutDs("ScreenId") & "CALLED") += OutDs("Mode") + StrSeperator
                Session.Item(OutDs("ScreenId") & "CALLED") += OutDs("KeyFields")
                Session.Item(OutDs("ScreenId") & "PrntTlBarAXN") = OutDs("Mode")
                ' With a SplitLength above 1, EV and N screen types open through a startup script,
                ' while every other type redirects.
                If OutDs("SplitLength") > 1 Then
                    Select Case UCase(OutDs("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", OutDs("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", OutDs("PageType"))
                        Case Else
                            Response.Redirect(OutDs("PageType"), False)
                    End Select
                Else
                    Response.Redirect(OutDs("PageType"), False)
                End If
                HdnPageQryStrVal.Value = StrPrvHdnVal
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Declarations"

#End Region


#Region "User Defined Functions"

#Region "Change Column Values"

    ''' <summary>
    ''' ColnEntVar is an array of Collections keyed "NAME" and "INNERTEXT". Every entry whose NAME
    ''' matches is updated, because the loop has no Exit For. With Append, the value is
    ''' concatenated, so "AB" plus "C" gives "ABC".
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try

            Dim i As Integer
            Dim StrChangeText

            For i = 0 To UBound(ColnEntVar)
                If ColnEntVar(i)("NAME") = ItemName Then
                    StrChangeText = ColnEntVar(i)("INNERTEXT")
                    ' A Collection item cannot be reassigned, so it is removed and re-added under
                    ' the same key. This moves it to the end of the collection but does not affect
                    ' keyed lookups.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(StrChangeText + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first matching NAME. It returns "" when ColnEntVar is Nothing
    ''' or nothing matches.
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim i As Integer
            If Not IsNothing(ColnEntVar) Then
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If


        Catch
            Throw
        End Try

    End Function

#End Region

#Region "FnIsMsgTypeExist"
    ''' <summary>
    ''' Counts direct children of the ERRMSG root named MsgType and returns True if there is at
    ''' least one, otherwise the default False. If the document has no ERRMSG root, XErMsg is
    ''' Nothing and the resulting exception is rethrown.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(StrXML)
            Dim XErMsg As XmlNode = XDoc.SelectSingleNode("ERRMSG")
            Dim iNodeCount As Integer = XErMsg.SelectNodes(MsgType).Count
            If iNodeCount > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "FnMsgBoxSettings"
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try

            ' Assumes ERRMSG contains a MSGBOXSET element with BTNTYPE, DEFFOCUS and DEFEVENT
            ' children.
            Dim XEmsg As System.Xml.XmlElement = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = XEmsg.Item("BTNTYPE").InnerText
            StrDefFocus = XEmsg.Item("DEFFOCUS").InnerText
            StrDefEvent = XEmsg.Item("DEFEVENT").InnerText
            XEmsg = Nothing


        Catch
            Throw
        End Try

    End Function
#End Region

#Region "FnShowMsgPage"
    ''' <summary>
    ''' Shows the message XML in StrRtnErrMsg through the client-side FnDispMsg. An explicit
    ''' MSGBOXSET supplies the button settings; otherwise they are chosen from Action. For Action
    ''' "E" with an empty MSGVALUE, FnRetriveFromDs runs instead of a message.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrBtnType, StrYesOrNo, StrDefFocus, StrConfMsg As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(StrRtnErrMsg)
            Dim XErMsg As System.Xml.XmlNode = XDoc.SelectSingleNode("ERRMSG")
            If XErMsg.SelectNodes("MSGBOXSET").Count > 0 Then
                ' Arguments bind by position, so DEFFOCUS fills StrYesOrNo and DEFEVENT fills
                ' StrDefFocus.
                FnMsgBoxSettings(XDoc, StrBtnType, StrYesOrNo, StrDefFocus)
            Else
                ' An Action outside these cases leaves the settings as Nothing, and
                ' JavaScriptStringEncode turns those into empty strings in the script.
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrYesOrNo = "ok"
                        StrDefFocus = "ok"
                    Case "C", "A", "E"
                        ' Business-rule exceptions on C, A or E become a yes/no prompt. The text
                        ' of resource P038 is appended to MSGVALUE.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrYesOrNo = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrYesOrNo = "ok"
                            StrDefFocus = "ok"
                        End If
                    Case "CN"
                        ' For CN on a page with child pages, the confirmation text from resource
                        ' P039 is passed as a separate argument and is not merged into the
                        ' message.
                        If blnHasChildPage Then
                            StrConfMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnType = "yesno"
                            StrYesOrNo = "yes"
                            StrDefFocus = "yes"
                        Else
                            StrBtnType = "ok"
                            StrYesOrNo = "ok"
                            StrDefFocus = "ok"
                        End If
                End Select
            End If
            ' And evaluates both sides, so MSGVALUE is parsed even when Action is not "E".
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                'Showing message
                Dim StrScript As String = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrYesOrNo) & "','" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & HttpUtility.JavaScriptStringEncode(StrConfMsg) & "');"
                Dim Strtype As String
                'Set tool bar button on message box completion
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    ' Comparing an Object to Nothing with = also treats an empty string as
                    ' Nothing, so an empty ScrType falls back to "Y" when there are child pages
                    ' and "N" otherwise.
                    If Not ViewState("ScrType") = Nothing Then
                        Strtype = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            Strtype = "Y"
                        Else
                            Strtype = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(Strtype)
                    StrScript = StrScript + "FnAfterTBaction('" + Trim(Strtype) + "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ToolTxt.Value = ViewState("PreTBAction")
                    If Not ViewState("ScrType") = Nothing Then
                        Strtype = ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            Strtype = "Y"
                        Else
                            Strtype = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(Strtype)
                    StrScript = StrScript + "objTB.Build('" + Trim(Strtype) + "');objTB.fnChangeTBBtn('" + Trim(Strtype) + "');"
                End If
                StrScript = StrScript + "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The shown message is kept in ViewState for later postbacks.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If

        Catch
            Throw
        End Try
    End Function
#End Region


#Region "Replace Error"

    ''' <summary>
    ''' Replaces the first TagName element's content with the current first MSGVALUE text plus
    ''' value, whatever TagName is. For example, "Err1" plus "X" gives "Err1X". The result is
    ''' assigned as InnerXml, so markup in value is parsed as XML, and the whole document is
    ''' returned.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(XMLStr)
            Dim XEle As XmlElement = XDoc.GetElementsByTagName(TagName).Item(0)
            XEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Returns the inner XML, markup included, of the first TagName element anywhere in the
    ''' document, or "" if there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New System.Xml.XmlDocument
            XDoc.LoadXml(Str)
            Dim XNodelist As XmlNodeList = XDoc.GetElementsByTagName(TagName)
            If XNodelist.Count > 0 Then
                FnGetTagValue = XNodelist.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If

        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Return Hidden field"
    ''' <summary>
    ''' Returns the piece at a 1-based position of a pipe-split string. For example, "10|S1|P|RW"
    ''' with 2 gives "S1", and 5 gives "". The position must be 1 or more.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrSplit() As String
            ReDim StrSplit(4)
            ' Split replaces the array made by ReDim, so the preset size has no effect.
            StrSplit = Split(Value, "|")
            If StrSplit.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrSplit(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch

            Throw
        End Try
    End Function
#End Region


#Region "Find Un-Authorised"
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try

            ' Passes the session's UNQID along with the screen and key fields, and returns the
            ' result untyped.
            FnGetUnAuthorizedId = objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch

            Throw
        End Try
    End Function
#End Region

#End Region

End Class
End Namespace
