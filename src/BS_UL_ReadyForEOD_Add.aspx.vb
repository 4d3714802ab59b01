' Code-behind for a page that switches between draft, history and unauthorised views, jumps to
' other screens by lookup, and shows server XML messages in the browser. State is shared through
' three places. The hidden field HdnPageQryStrVal holds four pipe-separated values: menu id,
' screen id, menu path and access rights. The ColnEntVar array holds keyed NAME/INNERTEXT
' collections, including the operation tag evOprtnTag. Session keys end in "CALLED".
' FnInitScrSessions must fill the hidden field before any method that reads it through
' FnRetPageHdnVal. FnShowMsgPage parses StrRtnErrMsg, an XML string rooted at ERRMSG, and
' registers a startup script built from it.
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page

#Region "Variables declared as Private"
#End Region

#Region "Controls"
#End Region

#Region "Public Functions"
#Region "  FnGHU Tool Bar Action  "
    ''' <summary>
    ''' Works from the G, H or U letter in ToolTxt, not from the Action argument. blnFrmShowMsg set
    ''' to True skips the audit row. The same path also runs when the call comes back from a message
    ''' box.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try

            ' Positions are 1-based, so 1 to 4 give menu id, screen id, menu path and access
            ' rights.
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then      '/**For Audit Trail**/
                If blnFrmShowMsg = False Then
                    ' The audit row records only today's date, formatted with
                    ' Global_asax.DateFormat, and the menu id at position 1.
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' In view mode the page is reloaded through a redirect. In any other mode the data
                ' is loaded in place during this same request.
                If FnRtnColValue("evOprtnTag") = "V" Then       '/*In View mode we need to close the current screen so we cant use postback*/
                    ' The session entry keyed by screen id plus "CALLED" carries the chosen letter
                    ' to the reloaded page.
                    Session.Add(StrScrId & "CALLED", "G")
                    ' The tag is changed before the two storage calls, so what they save already
                    ' carries the new operation letter.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Passing False to Redirect lets the rest of the request run instead of
                        ' ending it. CHILD=YES is added only when the page is a child page.
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath, False)
                    End If
                Else                                            '/*In non view mode we need to load the screen with data*/
                    FnChangeColValues("evOprtnTag", "G")
                    ' The tag is set first, so ProcGetDraftAction runs with evOprtnTag already
                    ' "G".
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If
            ElseIf ToolTxt.Value.Trim = "H" Then  '/**For Audit Trail**/
                If blnFrmShowMsg = False Then
                    ' The H branch follows the G branch exactly, with "History" audited and
                    ' ProcGetHistoryAction as the loader.
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then       '/*In View mode we need to close the current screen so we cant use postback*/
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath, False)
                    End If
                Else                                            '/*In non view mode we need to load the screen with data*/
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If
            ElseIf ToolTxt.Value.Trim = "U" Then  '/**For Audit Trail**/
                If blnFrmShowMsg = False Then
                    ' The U branch follows the same pattern, with "GetUnauthorised" audited and
                    ' ProcGetUnauthorised as the loader.
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now().Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then       '/*In View mode we need to close the current screen so we cant use postback*/
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + StrAcr + "&MID=" + StrMnuId + "&SCR=" + StrScrId + "&MPT=" + StrMnuPath, False)
                    End If
                Else                                            '/*In non view mode we need to load the screen with data*/
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                End If

            End If
        Catch
            ' A bare Throw rethrows the exception and keeps its original stack trace; this holds
            ' for every Catch block here.
            Throw
        End Try
    End Function
#End Region
#Region "   GetIt  "
    ''' <summary>
    ''' Looks up the code typed into txtGetIt and opens the screen it names, either in a new window
    ''' or by redirect.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim StrItem As String
            Dim ColGetIt As Collection
            ' The lookup text is upper-cased, so "ab12" and "AB12" resolve the same way.
            StrItem = Request.Form("txtGetIt").ToUpper

            ColGetIt = New Collection
            ColGetIt = objUIFunctions.FnGetItCommon(StrItem, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

            ' A lookup that returns Nothing only puts focus back on the text box; no session
            ' values are written.
            If IsNothing(ColGetIt) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"

            ' HasValues is compared with -1, which is the numeric value of True in VB.
            If ColGetIt("HasValues") = -1 Then

                ' The current hidden value is saved here and put back at the end, so this page
                ' keeps its own menu, screen, path and rights.
                Dim StrPageQryValTemp As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = ColGetIt("MnuId") + "|"
                HdnPageQryStrVal.Value += ColGetIt("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColGetIt("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColGetIt("AccessRights") '        '/*Assigned values into hidden field which Shld be retrieved in the Child page*/

                '/*Below defined session shld be changed when the getitcommon functionality is changed*/
                Session(ColGetIt("ScreenId") & "CALLED") = ColGetIt("ScrAcronym") + StrSeperator
                ' With the line above, the CALLED entry becomes acronym, screen type, mode and key
                ' fields, in that order, joined by StrSeperator.
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("ScrType") + StrSeperator '/*In active session the screen type shud be stored for getting the add call screen type*/
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("Mode") + StrSeperator
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("KeyFields")

                ' The target screen's mode is stored under its screen id plus "PrntTlBarAXN".
                Session(ColGetIt("ScreenId") & "PrntTlBarAXN") = ColGetIt("Mode") '/*In active session the toolbar access thru calling screen shld be stored*/

                ' When SplitLength is 1 or less, the code always redirects, whatever the screen
                ' type.
                If ColGetIt("SplitLength") > 1 Then
                    Select Case UCase(ColGetIt("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"

                            ' PageType is registered as a startup script here, so for EV and N
                            ' screens it holds script text rather than a URL.
                            RegisterStartupScript("OpenNewWindow", ColGetIt("PageType").ToString)

                        Case "N"
                            RegisterStartupScript("OpenNewWindow", ColGetIt("PageType").ToString)
                        Case Else
                            ' Every other screen type is treated as a URL and redirected to, with
                            ' the request continuing.
                            Response.Redirect(ColGetIt("PageType"), False)
                    End Select

                Else
                    Response.Redirect(ColGetIt("PageType"), False)
                End If

                ' The restore runs even after a redirect, because Redirect was called with False.
                HdnPageQryStrVal.Value = StrPageQryValTemp

            End If

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Change Column Value"
    ''' <summary>
    ''' Replaces, or with Append set to True concatenates onto, the INNERTEXT of every entry whose
    ''' NAME matches. A name with no match leaves the array unchanged.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try

            Dim intLoopCnt As Integer
            Dim count As Integer
            Dim ColVal As Object
            count = UBound(ColnEntVar)
            For intLoopCnt = 0 To count
                If ColnEntVar(intLoopCnt).Item("NAME") = ItemName Then
                    ColVal = ColnEntVar(intLoopCnt).Item("INNERTEXT")
                    ' A VB Collection item cannot be overwritten in place. The item is removed and
                    ' re-added under the same key, so keyed lookups still find it.
                    ColnEntVar(intLoopCnt).Remove("INNERTEXT")
                    If Append = True Then
                        ' With Append, an INNERTEXT of "A" and an ItemValue of "B" become "AB".
                        ColnEntVar(intLoopCnt).Add(ColVal + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intLoopCnt).Add(ItemValue, "INNERTEXT")

                    End If
                End If
            Next intLoopCnt
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string when
    ''' nothing matches or the array is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            Dim intLoopCnt As Integer
            Dim intCount As Integer
            If IsNothing(ColnEntVar) = False Then
                intCount = UBound(ColnEntVar)
                For intLoopCnt = 0 To intCount
                    ' Only the first match is used, while FnChangeColValues updates all matches.
                    If ColnEntVar(intLoopCnt).Item("NAME") = ItemName Then
                        Return CStr(ColnEntVar(intLoopCnt).Item("INNERTEXT"))
                    End If
                Next intLoopCnt
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region " FnIsMsgTypeExist "
    ''' <summary>
    ''' Returns True when StrXML's ERRMSG root has at least one direct child named MsgType.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XmlDoc As System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlNode

            XmlDoc = New System.Xml.XmlDocument
            ' Clearing the resolver stops the document from loading external resources during
            ' parsing.
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrXML)
            ' The root must be ERRMSG. Only its direct children named MsgType are counted. The type
            ' nodes are upper case, as the OM writes them, and callers upper-case the name.
            xmlNode = XmlDoc.SelectSingleNode("ERRMSG")

            ' For example, "<ERRMSG><VALIDATIONS/><VALIDATIONS/></ERRMSG>" with "VALIDATIONS"
            ' counts 2 and returns True. A root other than ERRMSG leaves xmlNode as Nothing and
            ' this line throws.
            Dim intMsgCnt As Integer = xmlNode.SelectNodes(MsgType).Count
            If intMsgCnt > 0 Then
                Return True
            Else
                Return False
            End If

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "MsgBox Settings"
    ''' <summary>
    ''' Fills the three ByRef strings from ERRMSG/MSGBOXSET, letting the server's message set the
    ''' buttons, focus and default event.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As System.Xml.XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Dim objXmlElmtForMsgBoxSet As System.Xml.XmlElement

        Try
            ' The element indexer returns the first child with that name. A missing MSGBOXSET or
            ' child makes a later line throw.
            objXmlElmtForMsgBoxSet = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = objXmlElmtForMsgBoxSet("BTNTYPE").InnerText
            StrDefFocus = objXmlElmtForMsgBoxSet("DEFFOCUS").InnerText
            StrDefEvent = objXmlElmtForMsgBoxSet("DEFEVENT").InnerText
            objXmlElmtForMsgBoxSet = Nothing
        Catch
            Throw
        End Try
    End Function

#End Region
#Region " Show Message in a Page "
    ''' <summary>
    ''' Picks message box settings, then either reloads data for an empty EOD message or registers a
    ''' FnDispMsg script. The script also rebuilds the toolbar or runs FnAfterTBaction when needed.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try

            Dim XmlDoc As System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlNode
            Dim StrEvent, StrButns, StrFocus As String
            Dim StrScrptToRegstr As String
            Dim StrAsgnScrType As String
            Dim blnExists As Boolean

            XmlDoc = New System.Xml.XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(StrRtnErrMsg)
            xmlNode = XmlDoc.SelectSingleNode("ERRMSG")

            ' Settings sent inside the message take precedence over the per-action defaults below.
            If xmlNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XmlDoc, StrButns, StrFocus, StrEvent)
            Else
                Select Case Action
                    ' For F, V, D, N and M no settings are assigned, so the three strings stay
                    ' Nothing and concatenate as empty text.
                    Case "F", "V" 'Retrieve with the data for Forward Auth. And View.
                    Case "D"
                    Case "N"
                    Case "M"
                    Case "R", "H", "G", "U", "PB", "Z", "CN", "AP"
                        StrButns = "ok"
                        StrFocus = "ok"
                        StrEvent = "ok"
                    Case "C", "A", "E"
                        'TO CHECK WHETHER THERE IS AN EXCEPTION MESSAGE.
                        blnExists = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        ' A BREXCEPTIONS node turns the message into a yes/no question. Focus goes
                        ' to yes, and the default event is no.
                        If blnExists = True Then
                            ' The question text is appended after the existing MSGVALUE content.
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrButns = "yesno"
                            StrFocus = "yes"
                            StrEvent = "no"
                        Else
                            StrButns = "ok"
                            StrFocus = "ok"
                            StrEvent = "ok"
                        End If
                End Select
            End If

            ' Only action E with an empty MSGVALUE takes this branch. No script is registered, and
            ' ViewState is not updated.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then 'it is in the FnEOD function
                FnRetriveFromDs() '1. call from the server instead of writing manual script
            Else ' if the message is coming from other functions
                Dim msg As String
                ' JavaScriptStringEncode escapes quotes and other special characters in the XML,
                ' so it stays inside the single-quoted JavaScript literal.
                msg = "<SCRIPT language='javascript'>" & "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & _
                        StrButns & "', 'Alert',true,'" & StrFocus & "','" & StrEvent & "');"

                ' The PROCESS check runs only after a toolbar action. VALIDATIONS is checked only
                ' when this first test fails.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then

                    ' A screen type kept in ViewState is used first. Otherwise it is "Y" when the
                    ' page has a child page and "N" when it does not.
                    If ViewState("ScrType") <> Nothing Then
                        StrAsgnScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrAsgnScrType = "Y"
                        Else
                            StrAsgnScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrAsgnScrType)        '/***********Trim Added for run problem***************/

                    msg += "FnAfterTBaction('" + Trim(StrAsgnScrType) + "');" '/***********Trim Added for run problem***************/
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    ' When validation messages come back, ToolTxt is reset to the toolbar action
                    ' saved before this one.
                    ToolTxt.Value = ViewState("PreTBAction")

                    If ViewState("ScrType") <> Nothing Then
                        StrAsgnScrType = ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrAsgnScrType = "Y"
                        Else
                            StrAsgnScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrAsgnScrType)         '/***********Trim Added for run problem***************/

                    ' The toolbar is rebuilt on the client for the screen type just written to
                    ' HdnScrType.
                    msg += "objTB.Build('" & Trim(StrAsgnScrType) & "');" & _
                           "objTB.fnChangeTBBtn('" & Trim(StrAsgnScrType) & "');"

                End If

                msg += "</SCRIPT>"
                StrScrptToRegstr = msg

                RegisterStartupScript("ErrorMsg", StrScrptToRegstr)

                ' The message is kept in ViewState, so it survives the next postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg

            End If

        Catch
            Throw
        End Try

    End Function
#End Region
#Region "Set Tag Value"
    ''' <summary>
    ''' Sets the first element named TagName anywhere in the document to the current MSGVALUE text
    ''' followed by value, then returns the whole document re-serialised.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XmlDoc As System.Xml.XmlDocument
            Dim XmlNd As System.Xml.XmlElement

            XmlDoc = New System.Xml.XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(XMLStr)
            ' A missing tag returns Nothing, and the next line then throws.
            XmlNd = XmlDoc.GetElementsByTagName(TagName).Item(0)
            ' The prefix always comes from MSGVALUE. The only caller passes MSGVALUE as TagName,
            ' so the effect is an append, for example "Limit exceeded." becomes "Limit exceeded.
            ' Do You Want to Continue? ".
            XmlNd.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value

            ' InnerXml of the document returns the full XML string, including the ERRMSG root.
            Return XmlDoc.InnerXml

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Get Tag Value"
    ''' <summary>
    ''' Returns the inner XML of the first element with the given tag name at any depth, or an empty
    ''' string when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim xmlDoc As System.Xml.XmlDocument
            Dim xmlList As System.Xml.XmlNodeList

            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(Str)
            xmlList = xmlDoc.GetElementsByTagName(TagName)
            If xmlList.Count > 0 Then
                ' InnerXml keeps markup and entities, so text containing "&" comes back as
                ' "&amp;".
                Return xmlList(0).InnerXml
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function
#End Region
#End Region
#Region "User Functions"
#Region "Return Hidden Values"
    ''' <summary>
    ''' Returns the part at a 1-based position in a pipe-separated string, or an empty string when
    ''' the string has fewer parts. The position must be 1 or more.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrPageHdnVal(4) As String   'Array Decl'ed for storing the Qry Str Vals

            ' For example, "M01|S22|Main|RW" gives four parts: position 2 returns "S22", and
            ' position 5 returns "".
            StrPageHdnVal = Split(Value, "|")

            If StrPageHdnVal.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrPageHdnVal(ForMenuOrScreenOrPathOrRights - 1)
            End If
            Return ""
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "To find whether the record is being pended or newly addedd and accordin0g to that returns the ID and stagecode of the record"
    ''' <summary>
    ''' Passes the session's UNQID along with the screen id and key fields to the shared UI
    ''' functions object, and returns its result unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Load Page Hidden values & Other Session Initiallization"
    ''' <summary>
    ''' Rebuilds the four-part hidden value one position at a time, taking each query string value
    ''' when present and otherwise keeping the previous value at that position.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is copied first, because the hidden field is overwritten piece by
            ' piece below.
            Dim StrPageHdnVal As String = HdnPageQryStrVal.Value
            ' A missing query key returns Nothing, which VB compares as equal to "", so missing
            ' and empty values both fall back to the stored part.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPageHdnVal, 1) + "|"
            End If

            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 2) + "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 3) + "|"
            End If

            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPageHdnVal, 4)
            End If

            ' HdnStrTag is updated only when access rights are non-empty; otherwise it keeps its
            ' earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then    'Assigning Tag in to the Hidden Field for Javascript Ref
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#End Region


End Class
End Namespace
