' Runs a data-entry page's toolbar actions (get draft, history, unauthorised), jumps to another
' screen from a typed code, and shows XML messages as a client-side dialog. Entity values live in
' ColnEntVar, an array of collections each keyed by NAME and INNERTEXT, and the evOprtnTag entry
' there records the current toolbar mode. Screen identity travels in HdnPageQryStrVal as menu id,
' screen name, menu path and access rights joined by "|". Session keys ending in "CALLED" carry
' the chosen action or target across redirects. Messages are read from StrRtnErrMsg, an XML string
' with an ERRMSG root.
Imports System.Data.SqlClient
Imports TTSelector.TTSelector
Imports TTDataAcess
Imports TTtext
Imports TTDateWeb.TTDateWeb
Imports System.Xml
Imports WELNONOFRW.FRW
Imports OM_FAS
Imports DAL_FAS

Namespace WELNONO

    Partial Public Class UL_MiscTrans_Add
        Inherits System.Web.UI.Page

#Region "Screen Level Functions & Methods"


        ''' <summary>
        ''' Runs the action in ToolTxt, not the Action argument; a ToolTxt value other than G, H or
        ''' U does nothing. Pass blnFrmShowMsg as True to skip the audit row, so a repeat call does
        ''' not log the same action twice.
        ''' </summary>
        Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            'To Do On Toolbar Click the Screen
            Try



                ' The four parts are read by 1-based position from the pipe-delimited hidden
                ' field; any part that is absent comes back as an empty string.
                Dim StrMId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                Dim StrScrName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

                Select Case ToolTxt.Value.Trim
                    Case "G" 'Get Draft
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetDraft")
                        End If
                        ' When the screen is in mode V, the action is stored in the session and
                        ' the page reloads itself through StrAddPageName so the action runs on the
                        ' new request; in any other mode it runs here at once.
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            Session.Add(StrScrName & "CALLED", "G")
                            'casting elements
                            FnChangeColValues("evOprtnTag", "G")
                            ' The tag is changed before the entities are copied to storage and
                            ' session, so the saved copy already carries the new mode.
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                ' Passing False to Redirect does not end the response, so the Try
                                ' block finishes normally. CHILD=YES is the only difference
                                ' between the two URLs.
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", "G")
                            ' Fetches the draft first, then stores entities and dataset fields, so
                            ' the saved state holds the fetched values.
                            ProcGetDraftAction()

                            'call element to DS
                            'casting elements
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                        End If

                    Case "H" 'History
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "History")
                        End If
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            ' Same pattern as the draft case, with H as both the session value and
                            ' the new tag.
                            Session.Add(StrScrName & "CALLED", "H")
                            'casting elements
                            FnChangeColValues("evOprtnTag", "H")
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", "H")
                            ProcGetHistoryAction()

                            'call element to DS
                            'casting elements
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                        End If

                    Case "U" 'Unauthorised
                        If Not blnFrmShowMsg Then
                            objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Date.Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                        End If
                        If FnRtnColValue("evOprtnTag") = "V" Then
                            ' Same pattern again, using U for the unauthorised fetch.
                            Session.Add(StrScrName & "CALLED", "U")
                            'casting elements
                            FnChangeColValues("evOprtnTag", "U")
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()
                            If IsChildPage Then
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                            Else
                                Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMId & "&SCR=" & StrScrName & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                            End If
                        Else
                            FnChangeColValues("evOprtnTag", "U")
                            ProcGetUnauthorised()

                            'call element to DS
                            'casting elements
                            AsgnEntColintoStorage()
                            AsgnDsfldsintoSession()

                        End If

                End Select



            Catch
                Throw
            End Try
        End Function
        Private Function FnGetIt()
            Try

                ' The typed code is uppercased before lookup, so matching ignores the case the
                ' user typed.
                Dim StrGetIt As String = Request.Form("txtGetIt").ToUpper
                Dim CollGetIt As New Collection
                'Retriving the Parameters
                CollGetIt = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

                ' Nothing means the lookup found no target, so focus goes back to the input box
                ' and no state is changed.
                If IsNothing(CollGetIt) Then
                    SetFocus("txtGetIt")
                    Exit Function
                End If
                Session("BtnTriggered") = "btnGetIt"
                ' Only a HasValues of -1 leads to navigation; any other value leaves the page as
                ' it is.
                If CollGetIt("HasValues") = -1 Then 'If value equals "-1" then Proceed further.
                    ' The current hidden value is saved here and put back at the end, so this page
                    ' keeps its own screen identity after the target's values have been written
                    ' in.
                    Dim pageQueryStr As String = HdnPageQryStrVal.Value
                    'To Store in Form Hidden to Pass in Query Str
                    HdnPageQryStrVal.Value = CollGetIt("MnuId") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("ScreenId") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("MenuPath") + "|"
                    HdnPageQryStrVal.Value += CollGetIt("AccessRights")


                    'To Store in Session Variable to Retreive In Coll function wherever we need
                    Session.Item(CollGetIt("ScreenId") & "CALLED") = CollGetIt("ScrAcronym") + StrSeperator
                    ' The session value holds acronym, screen type, mode and key fields joined by
                    ' StrSeperator, in that order, for the target screen to split.
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("ScrType") + StrSeperator
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("Mode") + StrSeperator
                    Session.Item(CollGetIt("ScreenId") & "CALLED") += CollGetIt("KeyFields")

                    Session.Item(CollGetIt.Item("ScreenId") & "PrntTlBarAXN") = CollGetIt.Item("Mode")
                    ' With SplitLength above 1, screen types EV and N open the target in a new
                    ' window through a startup script, and EV also sets evScrType; every other
                    ' case redirects in the same window.
                    If CollGetIt("SplitLength") > 1 Then
                        Select Case UCase(CollGetIt("ScrType"))
                            Case "EV"
                                Session.Item("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                            Case Else
                                Response.Redirect(CollGetIt("PageType"), False)
                        End Select
                    Else
                        ' Because Redirect is called with False, execution continues, so the
                        ' hidden value below is still restored.
                        Response.Redirect(CollGetIt("PageType"), False)
                    End If
                    'Returning values to the Query string
                    HdnPageQryStrVal.Value = pageQueryStr


                End If

            Catch
                Throw
            End Try
        End Function
#End Region
#Region "Element Level Functions"

        Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
            Try
                'Find and change its properties
                For i = 0 To UBound(ColnEntVar)

                    ' The loop does not stop at the first hit, so every entry with a matching NAME
                    ' is updated. ColnEntVar must not be Nothing here, because UBound is called
                    ' without a check.
                    If (ColnEntVar(i).Item("NAME") = ItemName) Then
                        Dim strTmp As Object = ColnEntVar(i).Item("INNERTEXT")
                        ' A Collection item cannot be overwritten by key, so it is removed and
                        ' added again. For example, with INNERTEXT "V" and ItemValue "G", Append
                        ' gives "VG" and a plain call gives "G".
                        ColnEntVar(i).Remove("INNERTEXT")
                        If Append Then
                            ColnEntVar(i).Add(strTmp + ItemValue, "INNERTEXT")
                        Else
                            ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                        End If
                    End If
                Next

            Catch
                Throw
            End Try
        End Function
        Function FnRtnColValue(ByVal ItemName As String) As String
            Try
                FnRtnColValue = ""
                ' A missing array returns an empty string instead of failing.
                If Not IsNothing(ColnEntVar) Then
                    For i = 0 To UBound(ColnEntVar)
                        If (ColnEntVar(i).Item("NAME") = ItemName) Then
                            ' Only the first matching entry is read, and an unmatched name returns
                            ' an empty string.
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
#Region "Message Box & Display Functions"
        Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
            Try
                Dim XD As New XmlDocument
                ' With no resolver, external DTDs and entities are not fetched while parsing.
                XD.XmlResolver = Nothing
                Dim Xn As XmlNode
                Dim IsNode As Integer
                XD.LoadXml(StrXML)
                ' The XML must have an ERRMSG root; without it Xn is Nothing and the loop throws.
                Xn = XD.SelectSingleNode("ERRMSG")
                For Each XChild As XmlNode In Xn.ChildNodes
                    ' Only direct children of ERRMSG are counted, not deeper descendants.
                    If UCase(XChild.Name) = UCase(MsgType) Then IsNode += 1
                Next
                ' With no match the function is never assigned and so returns False.
                If IsNode > 0 Then
                    FnIsMsgTypeExist = True
                End If

            Catch
                Throw
            End Try
        End Function
        Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

            Try
                Dim XMsg As XmlElement
                ' Reads ERRMSG/MSGBOXSET and its BTNTYPE, DEFFOCUS and DEFEVENT children into the
                ' three ByRef arguments; a missing child throws.
                XMsg = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
                StrBtnType = XMsg.Item("BTNTYPE").InnerText
                StrDefFocus = XMsg.Item("DEFFOCUS").InnerText
                StrDefEvent = XMsg.Item("DEFEVENT").InnerText

                XMsg = Nothing

            Catch
                Throw
            End Try
        End Function
        Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
            Try
                Dim XD As New XmlDocument
                XD.XmlResolver = Nothing
                Dim Xn As XmlNode
                ' StrRtnErrMsg must already hold the message XML when this is called.
                XD.LoadXml(StrRtnErrMsg)
                Xn = XD.SelectSingleNode("ERRMSG")
                Dim StrScr As String
                Dim PreBtnEvent As String
                Dim StrTBAction As String
                Dim StrBtnType As String
                Dim StrDefFocus As String
                Dim StrDefEvent As String

                ' Settings supplied in the message take precedence; the Action code chooses the
                ' buttons only when MSGBOXSET is absent.
                If Xn.SelectNodes("MSGBOXSET").Count > 0 Then
                    'Get the MessageBox Settings and show the Dialog So the Remaining fucntions are grayed in the back
                    FnMsgBoxSettings(XD, StrBtnType, StrDefFocus, StrDefEvent)
                Else
                    ' An action code not listed below leaves the three settings as Nothing, which
                    ' join into the script as empty strings.
                    Select Case Action
                        Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" 'NPS_F_MSG,NPS_S_MSG,NPS_D_MSG,New,NPS_M_MSG
                            StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                        Case "C", "A", "E" 'Cancel,Approve,Reject
                            ' Names are compared without regard to case. FnSetTagValue still
                            ' gets the original message.
                            If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                                ' For a business-rule exception, resource P038 is appended to
                                ' MSGVALUE and the dialog turns into yes/no, with focus on yes and
                                ' no as the default event.
                                StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                                StrBtnType = "yesno" : StrDefFocus = "yes" : StrDefEvent = "no"
                            Else
                                StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                            End If
                        Case "CN"
                            If blnHasChildPage Then
                                ' CN asks a yes/no question with resource P039 as the pre-button
                                ' text only when a child page exists.
                                PreBtnEvent = objTdll.FNReadResource("P039", strlang, "MSG")
                                StrBtnType = "yesno" : StrDefFocus = "yes" : StrDefEvent = "yes"
                            Else
                                StrBtnType = "ok" : StrDefFocus = "ok" : StrDefEvent = "ok"
                            End If
                    End Select
                End If


                ' Action E with an empty MSGVALUE shows no dialog; data is reloaded from the
                ' dataset and no script is registered.
                If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                    FnRetriveFromDs()
                    Exit Function
                Else
                    ' The message and the pre-button text are JavaScript-encoded because they sit
                    ' inside single-quoted string literals; the other arguments are inserted as
                    ' they are.
                    StrScr = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + StrBtnType + "', 'Alert',true,'" + StrDefFocus + "','" + StrDefEvent + "','" + System.Web.HttpUtility.JavaScriptStringEncode(PreBtnEvent) + "');"
                End If

                ' A Process message after a toolbar action calls FnAfterTBaction. A Validations
                ' message instead rebuilds the toolbar. Either way the mode comes from ViewState
                ' ScrType, or else Y when a child page exists and N otherwise.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If Not ViewState.Item("ScrType") = Nothing Then
                        StrTBAction = ViewState.Item("ScrType")
                    ElseIf blnHasChildPage = True Then
                        StrTBAction = "Y"
                    Else
                        StrTBAction = "N"
                    End If
                    HdnScrType.Value = Trim(StrTBAction)
                    StrScr = StrScr & "FnAfterTBaction('" & Trim(StrTBAction) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' Puts back the toolbar action saved before the failed validation, so the
                    ' rebuilt toolbar matches the earlier state.
                    ToolTxt.Value = ViewState.Item("PreTBAction")
                    If Not ViewState.Item("ScrType") = Nothing Then
                        StrTBAction = ViewState.Item("ScrType")
                    ElseIf blnHasChildPage = True Then
                        StrTBAction = "Y"
                    Else
                        StrTBAction = "N"
                    End If
                    HdnScrType.Value = Trim(StrTBAction)
                    StrScr = StrScr & "objTB.Build('" & Trim(StrTBAction) & "');objTB.fnChangeTBBtn('" & Trim(StrTBAction) & "');"
                End If

                StrScr = StrScr & "</SCRIPT>"
                ' The script is registered under the key ErrorMsg, so only one such message script
                ' is emitted per request.
                RegisterStartupScript("ErrorMsg", StrScr)
                ' The final message, including any appended resource text, is kept in ViewState
                ' for later postbacks.
                ViewState.Item("StrRtnErrMsg") = StrRtnErrMsg
            Catch
                Throw
            End Try
        End Function

#End Region
        Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
            Try
                Dim XmlDoc As New XmlDocument
                XmlDoc.XmlResolver = Nothing
                XmlDoc.LoadXml(XMLStr)
                Dim XElement As XmlElement
                ' The first element with TagName anywhere in the document is changed; if none
                ' exists the assignment throws.
                XElement = XmlDoc.GetElementsByTagName(TagName).Item(0)
                ' The new content is the current MSGVALUE content followed by value, parsed as
                ' XML. For example, "Saved." with value " Continue?" becomes "Saved. Continue?".
                XElement.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
                FnSetTagValue = XmlDoc.InnerXml
            Catch
                Throw
            End Try
        End Function
        Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
            Try
                Dim XmlDoc As New XmlDocument
                XmlDoc.XmlResolver = Nothing
                Dim XmlNLst As XmlNodeList
                XmlDoc.LoadXml(Str)
                XmlNLst = XmlDoc.GetElementsByTagName(TagName)

                If XmlNLst.Count > 0 Then
                    ' InnerXml keeps any child markup, so the result can contain tags as well as
                    ' text.
                    FnGetTagValue = XmlNLst(0).InnerXml
                Else
                    FnGetTagValue = ""
                End If
            Catch
                Throw
            End Try
        End Function
        Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
            Try                ' This Function is used to retrive the Menu_Id, Screen_Name ,Menu_path and AccessRights according to the Value passed
                Dim StrValArr(4) As String
                ' For "M01|SCR|Path|RW", position 2 returns "SCR" and position 5 returns an empty
                ' string. Position 0 reads index -1 and throws.
                StrValArr = Split(Value, "|")
                If StrValArr.Length >= ForMenuOrScreenOrPathOrRights Then
                    Return StrValArr(ForMenuOrScreenOrPathOrRights - 1)
                Else
                    Return ""
                End If
            Catch
                Throw
            End Try
        End Function
        Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
            Try
                ' Delegates to the shared UI helper with the session's UNQID added to the screen
                ' id and key fields.
                Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
            Catch
                Throw

            End Try
        End Function

    End Class
End Namespace
