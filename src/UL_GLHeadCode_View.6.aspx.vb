Imports System.Web.UI
Imports System.Math
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Handles the Get Draft (G), History (H) and UnAuthorise (U) toolbar buttons, choosing the
    ''' action from ToolTxt. Each branch follows the same pattern: it writes an audit row unless the
    ''' call came from the message box (blnFrmShowMsg). If the operation tag is "V" it redirects to
    ''' the add page; otherwise it loads the data on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False) 'Get Draft, History, Authorize, Delete, UnAuthorize Screen Init

        Try

            Dim StrMNUID As String
            Dim StrScrID As String
            Dim StrMdlPath As String
            Dim strAccRights As String
            ' Positions 1 to 4 of the pipe-separated hidden value are the menu id, screen id, menu
            ' path and access rights. They are passed on unchanged in the redirect query string so
            ' the target page gets the same context.
            StrMNUID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) 'To keep the Hidden Values in Query Strings
            StrScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMdlPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAccRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then 'Get Draft
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                ' A current tag of "V" means the page is in view mode. The action is then handed
                ' to StrAddPageName through a redirect rather than being loaded here.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    ' The screen-specific CALLED session key tells the target page which toolbar
                    ' action opened it.
                    Session.Add(StrScrID & "CALLED", "G") 'To Check the authorised page is called and to bind the incomplete and history(if any)
                    ' The tag is changed before the two storage calls so that whatever they
                    ' persist already carries the new operation tag.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        ' Passing False to Redirect avoids aborting the thread, so the code after
                        ' this call still runs. Child pages add CHILD=YES to the query string.
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the draft is loaded in place, and the collections are
                    ' stored again afterwards.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then 'History
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then

                    Session.Add(StrScrID & "CALLED", "H") 'To Check the authorised page is called and to bind the incomplete and history(if any)

                    ' Same flow as Get Draft, except the session and tag value is "H".
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then 'UnAuthorise
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then

                    Session.Add(StrScrID & "CALLED", "U") 'To Check the authorised page is called and to bind the incomplete and history(if any)

                    ' Same flow as Get Draft, except the session and tag value is "U".
                    FnChangeColValues("evOprtnTag", "U")

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & strAccRights & "&MID=" & StrMNUID & "&SCR=" & StrScrID & "&MPT=" & StrMdlPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            End If


        Catch
            ' A bare Throw rethrows the exception without resetting its stack trace. The other
            ' Catch blocks below do the same.
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Jumps to another screen by the key typed into txtGetIt. objUIFunctions resolves the key,
    ''' checking it against the user id and job role. The result is a Collection holding the target
    ''' menu, screen, mode and page, or Nothing when the key does not resolve.
    ''' </summary>
    Private Function FnGetIt()
        Try

            ' The form must post txtGetIt, because a missing field makes ToUpper fail. The key is
            ' upper-cased before lookup.
            Dim Key As String = Request.Form("txtGetIt").ToUpper()

            Dim collNVC = New Collection
            collNVC = objUIFunctions.FnGetItCommon(Key, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

            ' If the lookup returns Nothing, focus goes back to the input box and nothing else
            ' changes.
            If IsNothing(collNVC) = True Then
                SetFocus("txtGetIt")

                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the VB value of True.
            If collNVC("HasValues") = -1 Then
                ' The page's own pipe string is saved here and restored at the end. This lets
                ' HdnPageQryStrVal describe the target screen only while the jump is being
                ' prepared.
                Dim tempString As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = collNVC("MnuId") + ("|")
                HdnPageQryStrVal.Value += collNVC("ScreenId") + ("|")
                HdnPageQryStrVal.Value += collNVC("MenuPath") + ("|")
                HdnPageQryStrVal.Value += collNVC("AccessRights")

                ' The CALLED entry is built as acronym, screen type, mode and key fields, joined
                ' by StrSeperator. This gives the target screen its open mode and the record to
                ' load.
                Session.Item(collNVC("ScreenId") & "CALLED") = collNVC("ScrAcronym") + StrSeperator
                Session.Item(collNVC("ScreenId") & "CALLED") += collNVC("ScrType") + StrSeperator
                Session.Item(collNVC("ScreenId") & "CALLED") += collNVC("Mode") + StrSeperator
                Session.Item(collNVC("ScreenId") & "CALLED") += collNVC("KeyFields")

                Session.Item(collNVC("ScreenId") & "PrntTlBarAXN") = collNVC("Mode")

                ' Only results whose SplitLength is above 1 are checked for screen type. For
                ' those, EV and N screens open through a startup script in a new window, and any
                ' other type is redirected.
                If collNVC("SplitLength") > 1 Then
                    If UCase(collNVC("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"


                        RegisterStartupScript("OpenNewWindow", collNVC("PageType"))

                    ElseIf UCase(collNVC("ScrType")) = "N" Then

                        RegisterStartupScript("OpenNewWindow", collNVC("PageType"))
                    Else
                        Response.Redirect(collNVC("PageType"), False)
                    End If
                Else

                    Response.Redirect(collNVC("PageType"), False)
                End If

                ' This restore runs even after Redirect, because Redirect was called with False.
                HdnPageQryStrVal.Value = tempString

            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' ColnEntVar is an array of Collections, each with NAME and INNERTEXT keys. A Collection item
    ''' cannot be replaced in place, so the value is removed and added again under the same key.
    ''' Every entry whose NAME matches is updated, not just the first. With Append, an INNERTEXT of
    ''' "G" and an ItemValue of "X" give "GX".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) As Object 'Change the Collection values
        Dim I As Integer
        Dim InitValue As Object
        Try
            ' There is no Nothing check on ColnEntVar here, unlike in FnRtnColValue, so the array
            ' must already be loaded.
            For I = 0 To UBound(ColnEntVar)
                If ColnEntVar(I)("NAME") = ItemName Then
                    InitValue = ColnEntVar(I)("INNERTEXT")
                    ColnEntVar(I).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(I).Add(InitValue + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(I).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns an empty string when
    ''' the array is Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim Cnt As Integer
        Dim I As Integer
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                Cnt = UBound(ColnEntVar)
                For I = 0 To Cnt
                    If ColnEntVar(I)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(I)("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the ERRMSG root has at least one direct child named MsgType. Otherwise the
    ''' Boolean result keeps its default of False. The string must be XML with an ERRMSG root, or
    ''' Node is Nothing and the next call throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim Node As XmlNode
            Dim Coln As Integer

            Dim XDoc As XmlDocument = New XmlDocument

            XDoc.LoadXml(StrXML)
            Node = XDoc.SelectSingleNode("ERRMSG")
            Coln = Node.SelectNodes(MsgType).Count
            If Coln > 0 Then
                FnIsMsgTypeExist = True
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the three ByRef outputs from the BTNTYPE, DEFFOCUS and DEFEVENT children of
    ''' ERRMSG/MSGBOXSET. The caller only calls it after checking that MSGBOXSET exists.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XElement As XmlElement

            XElement = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = XElement("BTNTYPE").InnerText
            StrDefFocus = XElement("DEFFOCUS").InnerText
            StrDefEvent = XElement("DEFEVENT").InnerText
            XElement = Nothing
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns the XML in StrRtnErrMsg into a client-side FnDispMsg call. Button settings come from
    ''' MSGBOXSET when the message supplies them. Otherwise they are chosen from the action code.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim strScr As String
            Dim Node As XmlNode
            Dim XDoc As XmlDocument = New XmlDocument
            Dim StrBtnSet As String
            Dim StrDefaultFocus As String
            Dim StrDefaultEvent As String
            Dim AddMsgTxt As String


            XDoc.LoadXml(StrRtnErrMsg)
            Node = XDoc.SelectSingleNode("ERRMSG")

            If Node.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnSet, StrDefaultFocus, StrDefaultEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnSet = "ok"
                        StrDefaultFocus = "ok"
                        StrDefaultEvent = "ok"
                    ' For C, A and E, messages that carry BRExceptions get a yes/no box. The box
                    ' defaults its focus to yes and its event to no, and a resource text is
                    ' appended to MSGVALUE.
                    Case "C", "A", "E" 'Special Exception Report Message pops here
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnSet = "yesno"
                            StrDefaultFocus = "yes"
                            StrDefaultEvent = "no"
                        Else
                            StrBtnSet = "ok"
                            StrDefaultFocus = "ok"
                            StrDefaultEvent = "ok"
                        End If
                    ' For CN on a page with child pages, the extra resource text goes into the
                    ' separate AddMsgTxt argument instead of into the message.
                    Case "CN"
                        If blnHasChildPage = True Then
                            AddMsgTxt = objTdll.FNReadResource("P039", strlang, "MSG")
                            StrBtnSet = "yesno"
                            StrDefaultFocus = "yes"
                            StrDefaultEvent = "yes"
                        Else
                            StrBtnSet = "ok"
                            StrDefaultFocus = "ok"
                            StrDefaultEvent = "ok"
                        End If

                End Select
            End If

            'Refresh then update the Detail Page 
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then

                ' An E action with an empty message only refreshes the detail data. No message box
                ' script is registered in that case.
                FnRetriveFromDs()
                Exit Function
            End If
            ' Both the message and the extra text are JavaScript-string-encoded, because they are
            ' placed inside single-quoted script arguments.
            strScr = "<SCRIPT language='javascript'>FnDispMsg(" + "'" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "'" + "," + "''" + "," + "''" + "," + "'" + StrBtnSet + "'" + ", 'Alert',true,'" + StrDefaultFocus + "','" + StrDefaultEvent + "','" + HttpUtility.JavaScriptStringEncode(AddMsgTxt) + "');"

            ' The screen type comes from ViewState when it is set. Otherwise it is "Y" for pages
            ' with child pages and "N" for others. After a toolbar action, Process messages let
            ' the client continue through FnAfterTBaction.
            If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                Dim strCurScrType As String
                If ViewState("ScrType") <> Nothing Then
                    strCurScrType = ViewState("ScrType")
                Else
                    If blnHasChildPage = True Then
                        strCurScrType = "Y"
                    Else
                        strCurScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(strCurScrType)
                strScr = strScr + ("FnAfterTBaction(" + "'" + Trim(strCurScrType) + "');")
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                ' A Validations message restores the toolbar action that came before, then
                ' rebuilds and refreshes the client toolbar for the screen type.
                ToolTxt.Value = ViewState("PreTBAction")
                Dim strCurScrType As String
                If ViewState("ScrType") <> Nothing Then
                    strCurScrType = ViewState("ScrType")
                Else
                    If blnHasChildPage = True Then
                        strCurScrType = "Y"
                    Else
                        strCurScrType = "N"
                    End If
                End If
                HdnScrType.Value = Trim(strCurScrType)
                strScr = strScr + ("objTB.Build(" + "'" + Trim(strCurScrType) + "');")
                strScr = strScr + ("objTB.fnChangeTBBtn(" + "'" + Trim(strCurScrType) + "');")
            End If

            strScr = strScr + "</SCRIPT>"

            RegisterStartupScript("ErrorMsg", strScr)
            ' The message is kept in ViewState so it survives the postback that the message box
            ' triggers.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The new content of the first TagName element is the current MSGVALUE text followed by value.
    ''' When called with "MSGVALUE", a message "A." and a value "B" therefore become "A.B". The
    ''' whole document is returned as a string.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As XmlDocument = New XmlDocument
            XDoc.LoadXml(XMLStr)
            Dim EleList As XmlElement = XDoc.GetElementsByTagName(TagName).Item(0)
            EleList.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            Return XDoc.InnerXml

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with that tag anywhere in the document, or an
    ''' empty string if there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As XmlDocument = New XmlDocument
            XDoc.LoadXml(Str)
            Dim eleList As XmlNodeList = XDoc.GetElementsByTagName(TagName)
            If eleList.Count > 0 Then
                FnGetTagValue = eleList.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Uses a 1-based position in a pipe-separated string. For "M1|S2|P|R", position 2 gives "S2".
    ''' Position 5 gives an empty string, because the split yields only 4 parts.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrPage As String = Value
            Dim StrVal As String
            Dim StrRtnValue As String
            Dim strarray(4) As String
            strarray = Split(StrPage, "|")
            If strarray.Length >= ForMenuOrScreenOrPathOrRights Then
                StrVal = strarray(ForMenuOrScreenOrPathOrRights - 1)
                StrRtnValue = StrVal
            Else
                StrRtnValue = ""
            End If

            Return StrRtnValue
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try

            ' Passes the session's UNQID together with the screen id and key fields to
            ' objUIFunctions, and returns its result unchanged.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
