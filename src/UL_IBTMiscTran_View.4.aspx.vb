Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Xml
Imports System.Collections.Generic
Imports System.Web
Imports WELNONO.clsUIFunctions
Imports System.Web.UI.Page

Namespace WELNONO
    Partial Public Class UL_IBTMiscTran_View : Inherits System.Web.UI.Page

#Region "Declaration For ToolBar Items"
        ''This object variable should be Defined each time any toolbar item in asp:PlaceHolder is defined
#End Region
#Region "ChildPage Declaration"
#End Region

#Region "Code Related Toolbar Click"
#Region "Functions for GetIt and AdvancedSearch Activities"
        ''' <summary>
        ''' Drives this page's toolbar, quick-jump lookup and message popups around one hidden
        ''' field, HdnPageQryStrVal, which holds pipe-separated menu, screen, path and access-rights
        ''' values read back by position through FnRetPageHdnVal. The G, H and U toolbar actions
        ''' check the "evOprtnTag" entry in ColnEntVar: from "V" they persist state to session and
        ''' redirect to StrAddPageName, otherwise they run the draft, history or unauthorised
        ''' procedure in place. FnGetIt turns a typed code into another screen's navigation by
        ''' briefly swapping the hidden field and writing a "CALLED" session key. Messages arrive as
        ''' XML under an ERRMSG root in StrRtnErrMsg, and FnShowMsgPage picks the popup buttons and
        ''' emits the client script.
        ''' </summary>
        Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
            Try
                Dim StrMnuId, StrMnuPath, StrScrId, StrAccRights As String
                ' Each Enumerations.PgQStrEntity value is used by FnRetPageHdnVal as a 1-based
                ' position within the pipe-separated hidden value.
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
                StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
                StrAccRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR)

                ' The branch is chosen by the trimmed hidden ToolTxt value. When blnFrmShowMsg is
                ' True the audit insert is skipped; otherwise one audit row is written with
                ' today's date in Global_asax.DateFormat.
                If ToolTxt.Value.Trim = "G" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now().Date, Global_asax.DateFormat), "GetDraft")
                    End If

                    ' In view mode the page leaves for StrAddPageName. The action letter goes into
                    ' Session under the screen id plus "CALLED", and the entity collection and
                    ' dataset fields are saved first so the target page can read them. In any
                    ' other mode ProcGetDraftAction runs on this page and the state is saved
                    ' afterwards.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "G")
                        FnChangeColValues("evOprtnTag", "G")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            ' Redirect with False does not end the response, so the request keeps
                            ' running after this call. "&CHILD=YES" is added only for child pages.
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If
                    Else
                        FnChangeColValues("evOprtnTag", "G")
                        ProcGetDraftAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "H" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now().Date, Global_asax.DateFormat), "History")
                    End If

                    ' Same view-mode test as the draft branch, but it stores "H" and falls back to
                    ' ProcGetHistoryAction.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "H")
                        FnChangeColValues("evOprtnTag", "H")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", "H")
                        ProcGetHistoryAction()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                ElseIf ToolTxt.Value.Trim = "U" Then
                    If Not blnFrmShowMsg Then
                        objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId), Format(Now().Date, Global_asax.DateFormat), "GetUnauthorised")
                    End If

                    ' Same pattern again for unauthorised records, with "U" and
                    ' ProcGetUnauthorised.
                    If FnRtnColValue("evOprtnTag") = "V" Then
                        Session.Add(StrScrId & "CALLED", "U")
                        FnChangeColValues("evOprtnTag", "U")
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                        If IsChildPage Then
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                        Else
                            Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
                        End If

                    Else
                        FnChangeColValues("evOprtnTag", "U")
                        ProcGetUnauthorised()
                        AsgnEntColintoStorage()
                        AsgnDsfldsintoSession()
                    End If
                End If
            Catch
                ' Exceptions reach the caller unchanged. Every method below uses the same bare
                ' rethrow.
                Throw
            End Try
        End Function

        Private Function FnGetIt()
            Try
                ' The posted code is upper-cased, so lookups by FnGetItCommon ignore letter case.
                Dim StrGetIt As String = Request.Form("txtGetIt").ToUpper
                Dim colGetIt As New Collection
                colGetIt = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId), Session("evUsrId"), Session("evJobRole"))
                ' A Nothing result means the code was not resolved. Focus returns to the input box
                ' and the method jumps to the label at its end.
                If IsNothing(colGetIt) Then
                    SetFocus("txtGetIt")
                    GoTo FinallyBlock
                Else
                    Session("BtnTriggered") = "btnGetIt"
                    ' -1 is the numeric value of True in VB.
                    If colGetIt("HasValues") = -1 Then 'SUCCESS
                        ' The hidden field is swapped for the target screen's
                        ' menu|screen|path|rights and restored once navigation is queued, so this
                        ' page keeps its own values.
                        Dim strTempPageQryStrval As String = HdnPageQryStrVal.Value
                        HdnPageQryStrVal.Value = colGetIt("MnuId") + "|"
                        HdnPageQryStrVal.Value += colGetIt("ScreenId") + "|"
                        HdnPageQryStrVal.Value += colGetIt("MenuPath") + "|"
                        HdnPageQryStrVal.Value += colGetIt("AccessRights")

                        ' The "<ScreenId>CALLED" value is acronym, screen type, mode and key
                        ' fields joined by StrSeperator. For example acronym "A", type "N", mode
                        ' "G" and keys "K" give "A", sep, "N", sep, "G", sep, "K". "PrntTlBarAXN"
                        ' keeps the mode alone.
                        Session.Item(colGetIt("ScreenId") & "CALLED") = colGetIt("ScrAcronym") + StrSeperator

                        Session.Item(colGetIt("ScreenId") & "CALLED") += colGetIt("ScrType") + StrSeperator
                        Session.Item(colGetIt("ScreenId") & "CALLED") += colGetIt("Mode") + StrSeperator
                        Session.Item(colGetIt("ScreenId") & "CALLED") += colGetIt("KeyFields")
                        Session.Item(colGetIt("ScreenId") & "PrntTlBarAXN") = colGetIt("Mode")

                        ' With more than one input part, EV and N screen types are opened by a
                        ' startup script built from PageType, and EV also sets
                        ' Session("evScrType"). Every other type, and single-part input, is sent
                        ' to PageType by a server redirect. UCase makes the type test
                        ' case-insensitive.
                        If colGetIt("SplitLength") > 1 Then 'Navigate to Caller Screen and raise single input 
                            If UCase(colGetIt("ScrType")) = "EV" Then
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", colGetIt("PageType"))
                            ElseIf UCase(colGetIt("ScrType")) = "N" Then
                                RegisterStartupScript("OpenNewWindow", colGetIt("PageType"))
                            Else
                                Response.Redirect(colGetIt("PageType"), False)
                            End If
                        Else
                            Response.Redirect(colGetIt("PageType"), False)
                        End If
                        HdnPageQryStrVal.Value = strTempPageQryStrval
                    End If
                End If
FinallyBlock:
            Catch
                Throw
            End Try
        End Function
#End Region

        ''' <summary>
        ''' ColnEntVar is an array of Collections keyed "NAME" and "INNERTEXT". A Collection item
        ''' cannot be replaced, so the value is removed and re-added under the same key. Every entry
        ''' with a matching NAME is updated, not just the first. With Append, the new text follows
        ''' the old, so "AB" plus "C" gives "ABC". ColnEntVar must be set before this call.
        ''' </summary>
        Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
            Try
                Dim i As Integer
                Dim InsertText
                For i = 0 To UBound(ColnEntVar)
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        InsertText = ColnEntVar(i).Item("INNERTEXT")
                        ColnEntVar(i).Remove("INNERTEXT")
                        If Append Then
                            ColnEntVar(i).Add(InsertText + ItemValue, "INNERTEXT")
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
        ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string
        ''' when ColnEntVar is Nothing or nothing matches.
        ''' </summary>
        Public Function FnRtnColValue(ByVal ItemName As String) As String
            Try
                Dim StrTag As String = ""
                Dim i, Count As Integer

                If Not IsNothing(ColnEntVar) Then
                    Count = UBound(ColnEntVar)
                    For i = 0 To Count
                        If ColnEntVar(i).Item("NAME") = ItemName Then
                            StrTag = ColnEntVar(i).Item("INNERTEXT")
                            Exit For
                        End If
                    Next
                End If
                Return StrTag
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' True when the ERRMSG root has at least one direct child named MsgType. Otherwise the
        ''' function ends without Return and gives the Boolean default, False. A document without
        ''' ERRMSG leaves XNd as Nothing and raises an exception.
        ''' </summary>
        Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
            Try
                Dim XDoc As New Xml.XmlDocument
                XDoc.LoadXml(StrXML)
                Dim XNd As XmlNode = XDoc.SelectSingleNode("ERRMSG")
                Dim Xnl As XmlNodeList = XNd.SelectNodes(MsgType)
                Dim Count As Integer = Xnl.Count
                If Count > 0 Then Return True
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Fills the three ByRef strings from ERRMSG/MSGBOXSET's BTNTYPE, DEFFOCUS and DEFEVENT
        ''' children, in that parameter order. Any missing child raises an exception.
        ''' </summary>
        Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
            Try
                Dim XElmntMbs As Xml.XmlElement
                XElmntMbs = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
                StrBtnType = XElmntMbs.Item("BTNTYPE").InnerText
                StrDefFocus = XElmntMbs.Item("DEFFOCUS").InnerText
                StrDefEvent = XElmntMbs.Item("DEFEVENT").InnerText
                XElmntMbs = Nothing
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' An explicit MSGBOXSET in the message overrides every per-action default below. An action
        ''' not listed leaves the button strings as Nothing, and they join into the script as empty
        ''' text.
        ''' </summary>
        Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
            Try
                Dim XDoc As XmlDocument
                Dim Xrow As XmlNode
                Dim StrPopupString As String
                Dim BtnType As String
                Dim DefaultFocus As String
                Dim DefaultEvent As String
                Dim StrTmpMsg As String
                Dim strPageScrType As String

                XDoc = New Xml.XmlDocument
                XDoc.LoadXml(StrRtnErrMsg)
                Xrow = XDoc.SelectSingleNode("ERRMSG")
                If Xrow.SelectNodes("MSGBOXSET").Count > 0 Then
                    FnMsgBoxSettings(XDoc, BtnType, DefaultEvent, DefaultFocus)
                Else
                    Select Case Action
                        Case "F", "V", "D"
                            BtnType = "ok"
                            DefaultEvent = "ok"
                            DefaultFocus = "ok"

                        Case "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                            BtnType = "ok"
                            DefaultEvent = "ok"
                            DefaultFocus = "ok"

                        Case "C", "A", "E"
                            ' For business-rule exceptions on C, A or E, resource text "P038" is
                            ' appended to MSGVALUE and a yes/no prompt is shown with focus on
                            ' "no".
                            If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                                StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                                BtnType = "yesno"
                                DefaultEvent = "yes"
                                DefaultFocus = "no"
                            Else
                                BtnType = "ok"
                                DefaultEvent = "ok"
                                DefaultFocus = "ok"
                            End If
                        Case "CN"
                            ' Only when the page has a child page is resource "P039" loaded into
                            ' StrTmpMsg. It is passed as the last FnDispMsg argument.
                            If blnHasChildPage Then
                                StrTmpMsg = objTdll.FNReadResource("P039", strlang, "MSG")
                                BtnType = "yesno"
                                DefaultEvent = "yes"
                                DefaultFocus = "yes"
                            Else
                                BtnType = "ok"
                                DefaultEvent = "ok"
                                DefaultFocus = "ok"
                            End If
                    End Select
                End If

                ' For E with an empty MSGVALUE no popup is built, and the data is reloaded through
                ' FnRetriveFromDs instead.
                If ((Action = "E") And (FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "")) Then
                    Call FnRetriveFromDs()
                Else


                    ' JavaScriptStringEncode escapes quotes and line breaks, so the XML can sit
                    ' inside the single-quoted script literals. A Nothing StrTmpMsg becomes an
                    ' empty literal.
                    StrPopupString = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & BtnType & "', 'Alert',true,'" & DefaultEvent & "','" & DefaultFocus & "','" & HttpUtility.JavaScriptStringEncode(StrTmpMsg) & "');"
                    ' After a toolbar action, a Process node takes precedence and hands the screen
                    ' type to FnAfterTBaction. For Validations, ToolTxt is restored to the action
                    ' saved in ViewState("PreTBAction") and the client toolbar is rebuilt. In both
                    ' cases the type comes from ViewState("ScrType") if set, else "Y" or "N" by
                    ' blnHasChildPage.
                    If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                        If ViewState("ScrType") <> Nothing Then
                            strPageScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                strPageScrType = "Y"
                            Else
                                strPageScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(strPageScrType)
                        StrPopupString = StrPopupString + "FnAfterTBaction('" & Trim(strPageScrType) & "');"
                    ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        ToolTxt.Value = ViewState("PreTBAction")
                        If ViewState("ScrType") <> Nothing Then
                            strPageScrType = ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                strPageScrType = "Y"
                            Else
                                strPageScrType = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(strPageScrType)
                        StrPopupString = StrPopupString & "objTB.Build('" & Trim(strPageScrType) & "');" & "objTB.fnChangeTBBtn('" & Trim(strPageScrType) & "');"

                    End If
                    StrPopupString = StrPopupString & "</SCRIPT>"

                    ' The fixed key "ErrorMsg" means only one such popup script is registered per
                    ' request.
                    RegisterStartupScript("ErrorMsg", StrPopupString)

                    ' The final message, including any appended P038 text, is kept in ViewState
                    ' for the next postback.
                    ViewState("StrRtnErrMsg") = StrRtnErrMsg
                End If


            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Replaces the first TagName element's inner XML with the current MSGVALUE text plus
        ''' value. For example, MSGVALUE "Saved." and value " Continue?" give "Saved. Continue?".
        ''' The value is set as InnerXml, so markup in it is parsed, and a missing tag raises an
        ''' exception.
        ''' </summary>
        Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
            Try
                Dim XDoc As New Xml.XmlDocument
                XDoc.LoadXml(XMLStr)
                Dim XNdList As XmlElement = XDoc.GetElementsByTagName(TagName).Item(0)
                XNdList.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
                Return XDoc.InnerXml
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Searches the whole document, not just the root's children, and returns the first match's
        ''' inner XML, or an empty string when the tag is absent.
        ''' </summary>
        Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
            Try
                Dim XDoc As New Xml.XmlDocument
                XDoc.LoadXml(Str)
                Dim XNdList As XmlNodeList = XDoc.GetElementsByTagName(TagName)
                If XNdList.Count > 0 Then
                    Return XNdList.Item(0).InnerXml
                Else
                    Return ""
                End If
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Splits on "|" and returns the part at the 1-based position. For "M1|S2|P3|R4" and
        ''' position 2 the result is "S2". For position 5 it is an empty string. Position 0 or less
        ''' indexes below the array and raises an exception.
        ''' </summary>
        Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
            Try
                Dim StrTemp(4) As String
                StrTemp = Split(Value, "|")
                If StrTemp.Length < ForMenuOrScreenOrPathOrRights Then
                    Return ""
                Else
                    Return StrTemp(ForMenuOrScreenOrPathOrRights - 1)
                End If
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Delegates to objUIFunctions with the session's "UNQID" added as the first argument.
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
