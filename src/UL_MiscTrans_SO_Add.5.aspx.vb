' Code-behind for an ASP.NET page that runs toolbar actions, jumps to other screens from a "get
' it" box, and shows message dialogs built from an XML string. The current menu id, screen id,
' menu path and access rights travel together in the pipe-delimited hidden field HdnPageQryStrVal,
' and FnRetPageHdnVal reads them by 1-based position. Page field values live in the ColnEntVar
' array of collections, each with NAME and INNERTEXT items; FnRtnColValue reads them and
' FnChangeColValues writes them, and the evOprtnTag entry among them decides whether a toolbar
' action redirects or runs in place. FnShowMsgPage reads StrRtnErrMsg, whose root is ERRMSG, picks
' the dialog buttons and registers a client script that calls FnDispMsg.
Imports System.Data.SqlClient
Imports System.Xml
Imports WELNONOFRW

Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web


Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page


#Region "TOOLBARSCRIPT"

    ' Variable used for Audit Trial Activity
#Region "Call Client Side GHU functions"


    ''' <summary>
    ''' The branch is chosen by the trimmed ToolTxt value G, H or U; any other value does nothing.
    ''' Each branch writes an audit row only when blnFrmShowMsg is False. If evOprtnTag is "V", the
    ''' action letter is saved in session under the screen id plus "CALLED", the state is stored,
    ''' and the browser goes to StrAddPageName; otherwise the action runs on this page.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' Positions 1 to 4 of the hidden field; any position that is missing comes back as "".
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMnuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrAccRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' Passing False to Redirect leaves the response running instead of ending it,
                    ' so the rest of the page lifecycle still runs. The CHILD=YES flag is added
                    ' only for child pages.
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else

                        Response.Redirect(StrAddPageName & "?ACR=" & StrAccRights & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)

                    End If
                Else
                    ' The tag is set before ProcGetDraftAction, and storage and session are saved
                    ' after it, so whatever the procedure changed is captured.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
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
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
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
            ' Rethrows the error unchanged, keeping its stack trace.
            Throw
        End Try
    End Function

#End Region 'Call Client Side GHU functions

#Region "GETIT"
    ''' <summary>
    ''' The typed text is uppercased and handed to FnGetItCommon together with the current screen
    ''' id, user and job role. A Nothing result puts focus back on the box. A result with values
    ''' sets up the hidden field and session keys for the target screen, then opens it in a new
    ''' window or redirects to it.
    ''' </summary>
    Private Function FnGetIt()
        Try

            Dim StrTxtGetIt As String = Request.Form("txtGetIt").ToUpper
            Dim colMnu As New Collection
            colMnu = objUIFunctions.FnGetItCommon(StrTxtGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(colMnu) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the integer value of True in VB. Any other value ends the method with only
            ' BtnTriggered set.
            If colMnu("HasValues") = -1 Then
                Dim tmpHdnVal As String = HdnPageQryStrVal.Value
                ' The value is built in the same layout FnRetPageHdnVal reads. For example, MnuId
                ' "M1", ScreenId "S2", path "P" and rights "R" give "M1|S2|P|R".
                HdnPageQryStrVal.Value = colMnu("MnuId") + "|"
                HdnPageQryStrVal.Value += colMnu("ScreenId") + "|"
                HdnPageQryStrVal.Value += colMnu("MenuPath") + "|"
                HdnPageQryStrVal.Value += colMnu("AccessRights")
                ' The CALLED value joins acronym, screen type, mode and key fields with
                ' StrSeperator. PrntTlBarAXN keeps the mode by itself.
                Session.Item(colMnu("ScreenId") & "CALLED") = colMnu("ScrAcronym") + StrSeperator
                Session.Item(colMnu("ScreenId") & "CALLED") += colMnu("ScrType") + StrSeperator
                Session.Item(colMnu("ScreenId") & "CALLED") += colMnu("Mode") + StrSeperator
                Session.Item(colMnu("ScreenId") & "CALLED") += colMnu("KeyFields")
                Session.Item(colMnu("ScreenId") & "PrntTlBarAXN") = colMnu("Mode")

                ' When SplitLength is above 1, screen types EV and N are opened through a startup
                ' script and every other type is redirected. When it is 1 or less, the page always
                ' redirects.
                If colMnu("SplitLength") > 1 Then
                    Select Case UCase(colMnu("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", colMnu("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", colMnu("PageType"))
                        Case Else
                            Response.Redirect(colMnu("PageType"), False)
                    End Select
                Else
                    Response.Redirect(colMnu("PageType"), False)
                End If
                ' Restoring the value makes the page keep its own menu and screen values after the
                ' navigation is set up.
                HdnPageQryStrVal.Value = tmpHdnVal
                Exit Function

            End If

        Catch
            Throw
        End Try

    End Function

#End Region 'GETIT

#Region "Function to assign key field values from UI to Column and Entity Variables"

    ''' <summary>
    ''' Every entry whose NAME matches is updated, because the loop has no Exit For, and no match
    ''' changes nothing. A VB Collection item cannot be reassigned, so INNERTEXT is removed and
    ''' added again under the same key. With Append, the value is joined with +, so "AB" and "C"
    ''' give "ABC". Unlike FnRtnColValue, there is no Nothing check, so UBound raises an error if
    ''' ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Dim intItems As Integer
        Dim i As Integer
        Dim Colvalue, ItemVal As Object

        Try

            intItems = UBound(ColnEntVar)
            For i = 0 To intItems
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    Colvalue = ColnEntVar(i).Item("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(i).Add(Colvalue + ItemValue, "INNERTEXT")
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
    ''' Returns the INNERTEXT of the first entry with a matching NAME. It returns "" when ColnEntVar
    ''' is Nothing or no entry matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim intItems As Integer
        Dim i As Integer
        Dim ItemValue As String
        Try
            ItemValue = ""
            If Not IsNothing(ColnEntVar) Then
                intItems = UBound(ColnEntVar)
                For i = 0 To intItems
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        ItemValue = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
        Return ItemValue
    End Function

#End Region 'Function to assign key field values from UI to Column and Entity Variables

#End Region 'TOOLBARSCRIPT

#Region "MESSAGEPROCESSING"

    ''*********************************************************  MESSAGE CONSTANTS  *********************************************************

#Region "Check if msg type exists"

    ''' <summary>
    ''' Counts the direct children of ERRMSG named MsgType. With none, the function ends without a
    ''' Return and gives False. A document without an ERRMSG root leaves rootNode as Nothing, so the
    ''' call raises an error.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        'Start of Function
        Try
            Dim xmlDoc As New XmlDocument
            Dim rootNode As XmlNode
            Dim MsgNodesCnt As Integer
            ' With no resolver, external DTDs and entities are not fetched while the string is
            ' parsed.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(StrXML)
            rootNode = xmlDoc.SelectSingleNode("ERRMSG")
            MsgNodesCnt = rootNode.SelectNodes(MsgType).Count

            If MsgNodesCnt > 0 Then
                Return True
            End If

        Catch
            Throw
        End Try
    End Function

#End Region 'Check if msg type exists

    ''' <summary>
    ''' Copies the three MSGBOXSET children into the ByRef arguments. The caller checks that
    ''' MSGBOXSET exists, but a missing BTNTYPE, DEFFOCUS or DEFEVENT child still raises an error.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim NdMssgBox As XmlElement
            NdMssgBox = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = NdMssgBox.Item("BTNTYPE").InnerText
            StrDefFocus = NdMssgBox.Item("DEFFOCUS").InnerText
            StrDefEvent = NdMssgBox.Item("DEFEVENT").InnerText
            NdMssgBox = Nothing
        Catch
            Throw
        End Try
    End Function

#Region "Show Message Bar"

    ''' <summary>
    ''' Settings from MSGBOXSET win; without it, Action picks them. For C, A and E with a
    ''' BRExceptions node, resource P038 is appended to MSGVALUE and a yes/no box is shown with
    ''' focus on yes and "no" as the default event. For CN on a page with child pages, resource P039
    ''' becomes the field list. An Action not listed leaves the strings Nothing, which join as empty
    ''' text.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Try
            Dim strMsg As String
            Dim StrBtnType As String
            Dim StrDefFocus As String
            Dim StrDefEvent As String
            Dim StrNavScrType As String
            Dim xmlDoc As New XmlDocument
            Dim rootNode As XmlNode
            Dim blnIsValidNode As Boolean
            Dim StrFldLst As String


            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(StrRtnErrMsg)
            rootNode = xmlDoc.SelectSingleNode("ERRMSG")

            'Step 3
            If rootNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xmlDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        'Step 4 C is for customized messages
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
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
                        If blnHasChildPage = True Then
                            StrFldLst = objTdll.FNReadResource("P039", strlang, "MSG")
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
            ' FnGetTagValue returns "" for a missing tag too, so Action "E" with no MSGVALUE or an
            ' empty one skips the dialog and calls FnRetriveFromDs.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else

                ' JavaScriptStringEncode escapes quotes and line breaks so the XML and the field
                ' list fit inside single-quoted JavaScript strings. The button, focus and event
                ' values are inserted without encoding.
                strMsg = "<SCRIPT language='javascript'>" & _
                              "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(StrFldLst) & "');"

                ' The Process check comes first, so when AfterTbAction is True and both Process
                ' and Validations nodes exist, only FnAfterTBaction is added. For Validations,
                ' ToolTxt goes back to the previous toolbar action and the toolbar is rebuilt for
                ' the screen type.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    ' Comparing an Object to Nothing with = treats an empty string as Nothing. An
                    ' empty ScrType therefore also falls back to "Y" or "N" from blnHasChildPage.
                    If Not Me.ViewState("ScrType") = Nothing Then
                        StrNavScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrNavScrType = "Y"
                        Else
                            StrNavScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrNavScrType)
                    strMsg = strMsg & "FnAfterTBaction('" & Trim(StrNavScrType) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Not Me.ViewState("ScrType") = Nothing Then
                        StrNavScrType = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage = True Then
                            StrNavScrType = "Y"
                        Else
                            StrNavScrType = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrNavScrType)
                    strMsg = strMsg & "objTB.Build('" & Trim(StrNavScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrNavScrType) & "');"
                End If

                strMsg = strMsg & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", strMsg)
                ' The saved text includes any P038 suffix that was appended above.
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If

        Catch
            Throw
        End Try
    End Function

#End Region 'Show Message Bar

    ''' <summary>
    ''' Whatever TagName is, the new content is the current MSGVALUE content plus value; for
    ''' example, "Saved." and " Continue?" give "Saved. Continue?". Because it is assigned as
    ''' InnerXml, markup in value is parsed. A missing tag leaves Elmt as Nothing and raises an
    ''' error.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String

        Try
            Dim XDoc As New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            Dim Elmt As XmlElement

            Elmt = XDoc.GetElementsByTagName(TagName).Item(0)
            Elmt.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value

            Return XDoc.InnerXml

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Searches the whole document and returns the inner markup of the first element with that
    ''' name, not just its text. It returns "" when no element matches.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            Dim Nodelist As XmlNodeList
            Dim Nd As XmlNode

            Nodelist = XDoc.GetElementsByTagName(TagName)

            If Nodelist.Count > 0 Then
                Nd = Nodelist(0)
                Return Nd.InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The position is 1-based. With "M1|S2|P|R", position 2 gives "S2", and position 5 gives ""
    ''' because only four parts exist. An empty Value splits into one empty part, so position 1
    ''' returns "". Position 0 would index -1 and raise an error.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            'This routine will take the entire value stored in Hidden variable and spilt its up and returns it requested value
            Dim StrArr(4) As String
            ' Split replaces the array declared above, whatever the number of parts.
            StrArr = Split(Value, "|")
            If StrArr.Length < ForMenuOrScreenOrPathOrRights Then
                Return ""
            Else
                Return StrArr(ForMenuOrScreenOrPathOrRights - 1)
            End If
        Catch
            Throw
        End Try
    End Function

#End Region 'MESSAGEPROCESSING

#Region "Retrieve UnAuthorized Id"
    ''' <summary>
    ''' Passes the session's UNQID along with the screen id and key fields. No return type is
    ''' declared, so the result comes back as Object.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Declarations"

#End Region ' Page Level Declarations

End Class
End Namespace
