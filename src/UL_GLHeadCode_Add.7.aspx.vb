' Code-behind for a screen page that runs the Get Draft, History and Get Unauthorised toolbar
' actions, jumps to other screens from a typed shortcut, and shows server messages as a
' client-side message box. Screen context travels in the hidden field HdnPageQryStrVal as four
' pipe-separated parts, which FnRetPageHdnVal reads by position. Page state lives in ColnEntVar,
' an array of collections keyed by NAME and INNERTEXT, which FnChangeColValues writes and
' FnRtnColValue reads; the evOprtnTag entry decides whether an action redirects or runs in place.
' FnShowMsgPage parses the ERRMSG XML in StrRtnErrMsg, picks buttons, and registers a startup
' script calling FnDispMsg.
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports OM_FAS.Web
Imports OM_FAS.Web.UIFunctions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Xml
Imports TTdataaccess.Web.CommonFunctions
Imports TTDateweb.Web.UIFunctions
Imports TTDateweb.Web.HTMLControls
Imports TTSelector.Web.Selector
Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

#Region "Variable Declaration"

#End Region

#Region "General Coding"
    ''' <summary>
    ''' Dispatches on the trimmed ToolTxt value, not on Action; any value other than G, H or U does
    ''' nothing. Passing blnFrmShowMsg as True skips the audit insert, so no audit row is written.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim StrMenuId As String
            Dim StrScrId As String
            Dim StrMnuPath As String
            Dim StrAcr As String

            'Retrive Menu Id, Screen Id, Menu Path And Access Rights
            StrMenuId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4)

            ' The hidden value is split by FnRetPageHdnVal as 1 = menu id, 2 = screen id, 3 =
            ' menu path, 4 = access rights. The local StrMnuPath goes into MPT, and the field
            ' Me.StrScrType goes into SCRTYP.
            If Me.ToolTxt.Value.Trim = "G" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                ' With the tag at "V", the screen-id CALLED session key records the requested
                ' action, the tag is switched, entity columns and dataset fields are stored, and
                ' the browser goes to StrAddPageName. Otherwise the action's procedure runs on
                ' this page. Session.Add replaces an existing value under the same key.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId + "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Passing False to Redirect lets the page lifecycle finish instead of
                        ' ending the response at once. A hidden value "M1|S2|P|RW" gives
                        ' ?ACR=RW&MID=M1&SCR=S2&MPT=P, then SCRTYP and, for a child page,
                        ' CHILD=YES.
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' The tag is set before ProcGetDraftAction, so it already reads "G" while that
                    ' procedure runs and when storage is written afterwards.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf Me.ToolTxt.Value.Trim = "H" Then

                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")

                ' Same split as Get Draft: redirect from view mode, otherwise tag "H" and
                ' ProcGetHistoryAction in place.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId + "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf Me.ToolTxt.Value.Trim = "U" Then

                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                ' Same split again with tag "U" and ProcGetUnauthorised.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId + "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" + StrAcr + "&MID=" + StrMenuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&SCRTYP=" + Me.StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            End If
        Catch
            ' A bare Throw rethrows the original exception with its stack trace, so callers see
            ' the real failure point.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The posted form must contain txtGetIt. Its text is upper-cased before lookup, so codes match
    ''' regardless of typed case.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrGetIt As String
            StrGetIt = Request.Form("txtGetIt").ToUpper
            Dim Dic As New Collection
            Dim Path As String

            ' The code is resolved against the current screen id, user and job role. A Nothing
            ' result means no jump, and focus returns to the textbox.
            Dic = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(Dic) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"
            ' HasValues is compared with -1, the integer value VB gives True.
            If Dic("HasValues") = -1 Then
                ' The hidden value is swapped to the target screen's four parts while the jump is
                ' set up, then restored below. Because Redirect(…, False) does not end the
                ' response, the restore still runs.
                Path = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = Dic("MnuId") + "|"
                Me.HdnPageQryStrVal.Value += Dic("ScreenId") + "|"
                Me.HdnPageQryStrVal.Value += Dic("MenuPath") + "|"
                Me.HdnPageQryStrVal.Value += Dic("AccessRights")
                ' The target screen's CALLED entry holds acronym, type, mode and key fields joined
                ' by StrSeperator. PrntTlBarAXN holds the mode alone.
                Session.Item(Dic("ScreenId") & "CALLED") = Dic("ScrAcronym") + StrSeperator
                Session.Item(Dic("ScreenId") & "CALLED") += Dic("ScrType") + StrSeperator
                Session.Item(Dic("ScreenId") & "CALLED") += Dic("Mode") + StrSeperator
                Session.Item(Dic("ScreenId") & "CALLED") += Dic("KeyFields")
                Session.Item(Dic("ScreenId") & "PrntTlBarAXN") = Dic("Mode")
                ' With SplitLength above 1, types EV and N open a new window through a startup
                ' script built from PageType, and EV also sets evScrType. Other types, or a
                ' SplitLength of 1 or less, redirect to PageType.
                If Dic("SplitLength") > 1 Then
                    If UCase(Dic("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", Dic("PageType"))
                    ElseIf UCase(Dic("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", Dic("PageType"))
                    Else
                        Response.Redirect(Dic("PageType"), False)
                    End If
                Else
                    Response.Redirect(Dic("PageType"), False)
                End If
                Me.HdnPageQryStrVal.Value = Path
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Every entry whose NAME equals ItemName is updated, not only the first. ColnEntVar must be
    ''' set, because UBound is applied without a Nothing check. With INNERTEXT "AB", Append True and
    ''' ItemValue "C", the result is "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            Dim index As Integer
            Dim Tempstr As Object
            For index = 0 To UBound(ColnEntVar)

                If ColnEntVar(index).Item("NAME") = ItemName Then
                    Tempstr = ColnEntVar(index).Item("INNERTEXT")
                    ' A VB Collection item cannot be assigned by key, so it is removed and
                    ' re-added under the same key. The re-added item moves to the end of the
                    ' collection's order.
                    ColnEntVar(index).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(index).Add(Tempstr + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(index).Add(ItemValue, "INNERTEXT")
                    End If
                End If

            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the first match's INNERTEXT, or "" when ColnEntVar is Nothing or no name matches. An
    ''' empty result makes the toolbar's "V" tests false, so the in-page branch runs.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim index As Integer
            Dim Value As String = ""
            If Not IsNothing(ColnEntVar) Then
                For index = 0 To UBound(ColnEntVar)
                    If ColnEntVar(index).Item("NAME") = ItemName Then
                        Value = ColnEntVar(index).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
            Return Value
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Counts children of the root ERRMSG named MsgType. Callers upper-case the type, as the
    ''' message names its types in upper case. With no match, False is returned.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim LoadXMLDoc As New XmlDocument
            Dim xmlNd As XmlNode
            Dim XMLNDl As XmlNode
            Dim lenCount As Integer

            LoadXMLDoc.LoadXml(StrXML)
            xmlNd = LoadXMLDoc.SelectSingleNode("ERRMSG")
            ' SelectNodes with a bare name counts only direct children of ERRMSG. A document
            ' without an ERRMSG root leaves xmlNd as Nothing and throws.
            lenCount = xmlNd.SelectNodes(MsgType).Count

            If lenCount > 0 Then Return True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs from ERRMSG/MSGBOXSET. If BTNTYPE, DEFFOCUS or DEFEVENT is
    ''' absent, Item returns Nothing and reading InnerText throws.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, _
                             ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim xmlEleMsgBoxSet As XmlElement
            xmlEleMsgBoxSet = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = xmlEleMsgBoxSet.Item("BTNTYPE").InnerText
            StrDefFocus = xmlEleMsgBoxSet.Item("DEFFOCUS").InnerText
            StrDefEvent = xmlEleMsgBoxSet.Item("DEFEVENT").InnerText
            xmlEleMsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try

            Dim LoadXMLDoc As New XmlDocument
            Dim xmlNd As XmlNode
            Dim BtnType As String
            Dim DefaultFocus As String
            Dim DefaultEvent As String
            Dim ConfirmMsg As String
            Dim StrScrMsg As String
            Dim StrScrType As String

            LoadXMLDoc.LoadXml(StrRtnErrMsg)
            xmlNd = LoadXMLDoc.SelectSingleNode("ERRMSG")
            ' An explicit MSGBOXSET in the message overrides the per-action defaults below.
            If xmlNd.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(LoadXMLDoc, BtnType, DefaultFocus, DefaultEvent)
            Else
                Select Case Action
                    ' An action outside all the Case lists leaves the three settings unset.
                    ' JavaScriptStringEncode turns Nothing into an empty string in the script.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        BtnType = "ok"
                        DefaultFocus = "ok"
                        DefaultEvent = "ok"
                    Case "C", "A", "E"
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            ' When business-rule exceptions are present, resource P038 text is
                            ' appended after the existing MSGVALUE, and a yes/no box is shown.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            BtnType = "yesno"
                            DefaultFocus = "yes"
                            DefaultEvent = "no"
                        Else
                            BtnType = "ok"
                            DefaultFocus = "ok"
                            DefaultEvent = "ok"
                        End If
                    Case "CN"
                        ' Only a page with a child page asks for confirmation, with resource P039
                        ' passed as the confirm text. Otherwise a plain ok box is shown.
                        If Me.blnHasChildPage = True Then
                            ConfirmMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                            BtnType = "yesno"
                            DefaultFocus = "yes"
                            DefaultEvent = "yes"
                        Else
                            BtnType = "ok"
                            DefaultFocus = "ok"
                            DefaultEvent = "ok"
                        End If

                End Select
            End If
            ' An E action with an empty MSGVALUE shows nothing and reloads through
            ' FnRetriveFromDs. And does not short-circuit, so FnGetTagValue parses the XML for
            ' every action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                ' Each argument is JavaScript-string-encoded, so quotes or line breaks in the XML
                ' cannot end the single-quoted literals early. The script tag opened here is
                ' closed after the optional toolbar calls.
                StrScrMsg = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + System.Web.HttpUtility.JavaScriptStringEncode(BtnType) + "', 'Alert',true,'" + System.Web.HttpUtility.JavaScriptStringEncode(DefaultFocus) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(DefaultEvent) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(ConfirmMsg) + "');"
                ' After a toolbar action with a PROCESS message, the screen type comes from
                ' ViewState, else "Y" for a page with a child, else "N". It is stored in
                ' HdnScrType and passed to FnAfterTBaction.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    ElseIf Me.blnHasChildPage = True Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                    Me.HdnScrType.Value = Trim(StrScrType)
                    StrScrMsg = StrScrMsg & "FnAfterTBaction('" & Trim(StrScrType) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    Me.ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        StrScrType = ViewState("ScrType")
                    ElseIf Me.blnHasChildPage = True Then
                        StrScrType = "Y"
                    Else
                        StrScrType = "N"
                    End If
                    Me.HdnScrType.Value = Trim(StrScrType)
                    StrScrMsg = StrScrMsg & "objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');"
                End If

                StrScrMsg = StrScrMsg & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScrMsg)
                ' The final message, including any appended resource text, is kept in ViewState
                ' for later postbacks.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The first element named TagName gets the current MSGVALUE content followed by value,
    ''' whatever TagName is. With TagName MSGVALUE, as in the call above, this appends. InnerXml
    ''' parses value as markup, and a missing tag throws.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim LoadXMLDoc As New XmlDocument
            Dim xmlEle As XmlElement

            LoadXMLDoc.LoadXml(XMLStr)
            xmlEle = LoadXMLDoc.GetElementsByTagName(TagName).Item(0)
            xmlEle.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return LoadXMLDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' GetElementsByTagName searches the whole document, so the first matching element at any depth
    ''' is used. Its InnerXml keeps child markup, and "" is returned when none exists.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String

        Try
            Dim LoadXMLDoc As New XmlDocument
            Dim XMLNDl As XmlNodeList

            LoadXMLDoc.LoadXml(Str)
            XMLNDl = LoadXMLDoc.GetElementsByTagName(TagName)
            If XMLNDl.Count > 0 Then
                Return XMLNDl(0).InnerXml
            Else
                Return ""
            End If

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Splits on "|" and returns the 1-based part. For "M1|S2|P|RW", position 3 gives "P" and
    ''' position 5 gives "". The declared PageVal(4) is replaced by Split's array, and position 0
    ''' would index -1 and throw.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim PageVal(4) As String
            PageVal = Split(Value, "|")
            If Not PageVal.Length < ForMenuOrScreenOrPathOrRights Then
                Return PageVal(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Adds the session UNQID and passes the call through to objUIFunctions, returning its result
    ''' unchanged.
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
