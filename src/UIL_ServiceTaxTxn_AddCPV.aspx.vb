Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml.XPath
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Web

Imports WELNONOFRW
Imports OM_FAS
Imports System.Web.HttpServerUtility

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page
    'Local Variables used by user defined functions

#Region "ToolBar Click Action"
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try
            ' The hidden field holds the pipe-separated query values, and each enum member picks
            ' one field by position through FnRetPageHdnVal, so the field order must stay menu,
            ' screen, path, access rights.
            Dim StrMnuId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
            Dim StrScrId As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            Dim MPT As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
            Dim StrAcr As String = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.AccessRights)

            ' ToolTxt carries the toolbar code from the client: "G", "H" and "U" are handled here,
            ' and any other code falls through with no effect.
            If ToolTxt.Value.Trim = "G" Then

                ' The audit row is skipped when the call comes back from the message box, so one
                ' toolbar click is not audited twice.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                ' In view mode the action is not run on this page: it is recorded in session under
                ' the screen id plus "CALLED", the operation tag is switched, entity values and
                ' dataset fields are saved, and the add page is opened to carry it out.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "G")

                    FnChangeColValues("evOprtnTag", "G")

                    ' The storage and session saves must come after FnChangeColValues so the
                    ' redirected page reads the new operation tag.
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        ' Passing False to Redirect does not end the response, so code after this
                        ' line still runs; CHILD=YES is added only when this page is a child page.
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    ' Outside view mode the draft is fetched on this page, and the collection is
                    ' saved again afterwards so the next postback sees the "G" tag.
                    FnChangeColValues("evOprtnTag", "G")

                    ProcGetDraftAction()

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then

                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "History")
                End If

                ' Same view-mode routing as the draft case, recording "H" as the called action.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")

                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")

                    ProcGetHistoryAction()

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then

                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                ' Same view-mode routing as the draft case, recording "U" as the called action.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "U")

                    FnChangeColValues("evOprtnTag", "U")

                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()

                    If IsChildPage Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & StrScrId & "&MPT=" & MPT & "&SCRTYP=" & StrScrType, False)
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
        Finally
        End Try
    End Function

#End Region

    Private Function FnGetIt()
        Try
            Dim strGetId As String
            Dim strPrevQryStrVal As String
            Dim colGetValues As Collection

            ' The typed screen code is uppercased before lookup, so matching does not depend on
            ' case.
            strGetId = Request.Form("txtGetIt").ToUpper
            colGetValues = New Collection
            colGetValues = objUIFunctions.FnGetItCommon(strGetId, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, eHdnQryStr.ScreenID), Session("evUsrId"), Session("evJobRole"))

            ' A Nothing result means the code could not be resolved, and focus is sent back to the
            ' input box with no navigation.
            If IsNothing(colGetValues) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            Session("BtnTriggered") = "btnGetIt"
            ' HasValues is compared with -1, the integer value of True in Visual Basic.
            If colGetValues("HasValues") = -1 Then
                strPrevQryStrVal = Me.HdnPageQryStrVal.Value

                ' The hidden field is rebuilt for the target screen in the same
                ' menu|screen|path|rights order that FnRetPageHdnVal reads by position.
                Me.HdnPageQryStrVal.Value = colGetValues("MnuId") + "|"
                Me.HdnPageQryStrVal.Value += colGetValues("ScreenId") + "|"
                Me.HdnPageQryStrVal.Value += colGetValues("MenuPath") + "|"
                Me.HdnPageQryStrVal.Value += colGetValues("AccessRights")

                ' The target screen's CALLED entry is built as acronym, screen type, mode and key
                ' fields, joined by StrSeperator, and the mode is also kept under PrntTlBarAXN.
                Session.Item(colGetValues("ScreenId") & "CALLED") = colGetValues("ScrAcronym") + StrSeperator
                Session.Item(colGetValues("ScreenId") & "CALLED") += colGetValues("ScrType") + StrSeperator
                Session.Item(colGetValues("ScreenId") & "CALLED") += colGetValues("Mode") + StrSeperator
                Session.Item(colGetValues("ScreenId") & "CALLED") += colGetValues("KeyFields")

                Session.Item(colGetValues("ScreenId") & "PrntTlBarAXN") = colGetValues("Mode")

                ' With more than one split part, "EV" and "N" screens open in a new window through
                ' a startup script, and "EV" also sets evScrType; all other cases redirect.
                If colGetValues("SplitLength") > 1 Then
                    If UCase(colGetValues("ScrType")) = "EV" Then
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", colGetValues("PageType"))
                    ElseIf UCase(colGetValues("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", colGetValues("PageType"))
                    Else
                        Response.Redirect(colGetValues("PageType"), False)
                    End If
                Else
                    Response.Redirect(colGetValues("PageType"), False)
                End If
                ' The previous hidden value is put back, so this page keeps its own menu and
                ' screen values for whatever is rendered after the script or redirect.
                Me.HdnPageQryStrVal.Value = strPrevQryStrVal
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Every entry whose NAME matches is updated, not only the first; with Append, an INNERTEXT of
    ''' "AB" and an ItemValue of "C" give "ABC".
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Dim tmpStr As Object
        Try
            For i As Integer = 0 To UBound(ColnEntVar)
                If ColnEntVar(i).Item("NAME") = ItemName Then
                    tmpStr = ColnEntVar(i).Item("INNERTEXT")
                    ' A Visual Basic Collection item cannot be reassigned in place, so the keyed
                    ' INNERTEXT is removed and added again.
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(i).Add(tmpStr + ItemValue, "INNERTEXT")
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
    ''' Returns the INNERTEXT of the first entry whose NAME matches, or "" when none matches or
    ''' ColnEntVar is Nothing.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Dim s As String = ""
        Try
            Dim i, n As Integer
            If Not IsNothing(ColnEntVar) Then
                n = UBound(ColnEntVar)
                For i = 0 To n
                    If ColnEntVar(i).Item("NAME") = ItemName Then
                        s = ColnEntVar(i).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Counts only the direct children of the ERRMSG root that have the given element name; the
    ''' result stays False when there are none.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim TotUsr As Integer
        Try
            Dim XDoc As XmlDocument
            XDoc = New XmlDocument
            ' With no resolver set, the message XML is loaded without fetching any external
            ' resources.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)

            Dim RootNe As XmlNode
            RootNe = XDoc.SelectSingleNode("ERRMSG")

            TotUsr = RootNe.SelectNodes(MsgType).Count
            If TotUsr > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The three settings are handed back through the ByRef arguments; the function itself returns
    ''' nothing.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim ErrNe As XmlElement
            ErrNe = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")

            StrBtnType = ErrNe.Item("BTNTYPE").InnerText
            StrDefFocus = ErrNe.Item("DEFFOCUS").InnerText
            StrDefEvent = ErrNe.Item("DEFEVENT").InnerText

            ErrNe = Nothing

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one startup script that shows StrRtnErrMsg through FnDispMsg and then, depending on
    ''' the message types in it, either continues the toolbar action or rebuilds the toolbar.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim RtnScript As String
        Dim ScrType As String
        Dim UFocusCtn As String
        Dim BtnType As String, DefFocus As String, DefEvent As String
        Try
            Dim RootNe As XmlNode
            Dim XDoc As XmlDocument
            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)

            RootNe = XDoc.SelectSingleNode("ERRMSG")
            'To get button types, Deffocus, defevent from xml,for a particular error msg 
            If RootNe.SelectNodes("MSGBOXSET").Count > 0 Then
                ' Button settings inside the message XML take priority over the defaults chosen by
                ' action code below.
                FnMsgBoxSettings(XDoc, BtnType, DefFocus, DefEvent)
            Else
                Select Case Action
                    ' An action code outside every case leaves the three settings unset, and they
                    ' are concatenated into the script as empty text.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        BtnType = "ok"
                        DefFocus = "ok"
                        DefEvent = "ok"
                    Case "C", "A", "E"
                        ' For save-type actions a business-rule exception turns the message into a
                        ' yes/no question by appending resource P038 to MSGVALUE.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            BtnType = "yesno"
                            DefFocus = "yes"
                            DefEvent = "no"
                        Else
                            BtnType = "ok"
                            DefFocus = "ok"
                            DefEvent = "ok"
                        End If
                    Case "CN"
                        If blnHasChildPage Then
                            ' The P039 text is passed as the last FnDispMsg argument only in this
                            ' case; in every other case that argument is empty.
                            UFocusCtn = objTdll.FNReadResource("P039", strlang, "MSG")

                            BtnType = "yesno"
                            DefFocus = "yes"
                            DefEvent = "yes"
                        Else
                            BtnType = "ok"
                            DefFocus = "ok"
                            DefEvent = "ok"
                        End If

                End Select
            End If

            ' For action "E" with an empty MSGVALUE no message is shown: data is reloaded through
            ' FnRetriveFromDs and the function returns before any script is registered.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
                Exit Function
            Else
                ' JavaScriptStringEncode escapes the message and focus text so they can sit inside
                ' the single-quoted script arguments.
                RtnScript = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & BtnType & "', 'Alert',true,'" & DefFocus & "','" & DefEvent & "','" & HttpUtility.JavaScriptStringEncode(UFocusCtn) & "');"
            End If

            ' Visual Basic And does not short-circuit, so the Process check runs even when
            ' AfterTbAction is False.
            If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then

                ' The screen type comes from ViewState when set; otherwise it is "Y" for pages
                ' with a child page and "N" for the rest.
                If ViewState("ScrType") <> Nothing Then
                    ScrType = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If
                End If

                Me.HdnScrType.Value = Trim(ScrType)

                RtnScript += "FnAfterTBaction('" & Trim(ScrType) & "');"
            ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                ' After a validation message the toolbar code is rolled back to the action kept in
                ' ViewState, so the failed action is not treated as current.
                Me.ToolTxt.Value = ViewState("PreTBAction")

                If ViewState("ScrType") <> Nothing Then
                    ScrType = ViewState("ScrType")
                Else
                    If blnHasChildPage Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If
                End If

                Me.HdnScrType.Value = Trim(ScrType)
                RtnScript += "objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
            End If

            RtnScript += "</SCRIPT>"

            RegisterStartupScript("ErrorMsg", RtnScript)

            ' The final message, including any appended question text, is kept in ViewState for
            ' the next postback.
            ViewState("StrRtnErrMsg") = StrRtnErrMsg

        Catch
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' The new text is the current MSGVALUE plus value, whatever TagName is given; for example
    ''' "Rate missing." and "Continue?" give "Rate missing.Continue?". Because InnerXml is assigned,
    ''' value is parsed as markup.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XmlDoc As New XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(XMLStr)
            Dim xn As XmlElement
            xn = XmlDoc.GetElementsByTagName(TagName).Item(0)
            xn.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return XmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with that name anywhere in the document, or ""
    ''' when there is none.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XmlDoc As New XmlDocument
            XmlDoc.XmlResolver = Nothing
            XmlDoc.LoadXml(Str)
            Dim XNList As XmlNodeList
            XNList = XmlDoc.GetElementsByTagName(TagName)
            If XNList.Count > 0 Then
                Return XNList.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The index is 1-based: for "M1|S2|P|R" an index of 2 gives "S2", and an index beyond the
    ''' number of parts gives "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrArr(4) As String
            ' Split replaces the four-slot array declared above, so the part count comes only from
            ' the number of pipes in Value.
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

    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            ' The session's UNQID is passed together with the screen id and key fields, and the
            ' result is returned unchanged.
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields) 'Send back the result
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
