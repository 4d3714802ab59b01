Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTApplicationLog
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTWebSettings
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

#Region "RegionName"
    ''' <summary>
    ''' Runs the get-draft, history or get-unauthorised action chosen by the letter in ToolTxt ("G",
    ''' "H" or "U"); the Action argument plays no part in the choice, and any other letter does
    ''' nothing.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            ' The hidden field holds module, screen, menu path and access rights at pipe positions
            ' 1 to 4; they are used again to rebuild the query string if the page redirects.
            Dim ModuleID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim MenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim AccessRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                ' The audit row for the action is written only when blnFrmShowMsg is False, so
                ' calls that pass True skip the audit and only switch the operation tag and run or
                ' forward the action.
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                ' When the operation tag is "V", the action is not run here: its letter is put in
                ' session under ScreenID & "CALLED", the tag is switched, state is stored, and the
                ' add page is requested again with the same query values.
                If FnRtnColValue("evOprtnTag") = "V" Then 'To Incorporate DirectCall from Default Screen
                    ' Session.Add replaces any value already held under this key, so only the
                    ' latest action letter is kept.
                    Session.Add(ScreenID & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                    ' Redirect is called with endResponse False, so the request is not cut short
                    ' and control comes back to finish the branch; child pages get the extra
                    ' CHILD=YES parameter.
                    If IsChildPage = True Then Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ' Otherwise the action runs in place, and the storage calls come after it so
                    ' they capture the changed tag and whatever the action loaded.
                    ProcGetDraftAction()
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                End If
            ElseIf ToolTxt.Value.Trim = "H" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then 'To Incorporate DirectCall from Default Screen
                    Session.Add(ScreenID & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                    If IsChildPage = True Then Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                End If
            ElseIf ToolTxt.Value.Trim = "U" Then
                If blnFrmShowMsg = False Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then 'To Incorporate DirectCall from Default Screen
                    Session.Add(ScreenID & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                    If IsChildPage = True Then Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False) Else Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & ModuleID & "&SCR=" & ScreenID & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage() 'To Store the Variable 
                    AsgnDsfldsintoSession() 'To Store the Variable 
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Data Transfer"
    ''' <summary>
    ''' Resolves the uppercased code typed into txtGetIt, for the current screen, user and job role,
    ''' and opens the screen that FnGetItCommon describes.
    ''' </summary>
    Private Function FnGetIt()
        Try
            Dim strItemCode As String = Request.Form("txtGetIt").ToUpper
            Dim CollGetIt As New Collection
            CollGetIt = objUIFunctions.FnGetItCommon(strItemCode, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means no target was found: focus returns to the textbox and nothing
            ' else changes.
            If IsNothing(CollGetIt) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            ' -1 is the integer form of True in VB, so navigation happens only when the lookup
            ' returned values.
            If CollGetIt("HasValues") = -1 Then
                'BG_369
                'Add Module id also into Page Query String
                Dim hdnOldVal As String = HdnPageQryStrVal.Value
                ' The hidden field is rebuilt in the same Mnu|Screen|Path|Rights layout that
                ' FnRetPageHdnVal reads, so the target's module, screen and rights travel with the
                ' request; the old value is put back once the navigation is set up.
                HdnPageQryStrVal.Value = CollGetIt("MnuId") + "|"
                HdnPageQryStrVal.Value += CollGetIt("ScreenId") + "|"
                HdnPageQryStrVal.Value += CollGetIt("MenuPath") + "|"
                HdnPageQryStrVal.Value += CollGetIt("AccessRights")
                ' The target screen's "CALLED" entry gets acronym, screen type, mode and key
                ' fields joined by StrSeperator, while PrntTlBarAXN holds the mode alone.
                Session(CollGetIt("ScreenId") & "CALLED") = CollGetIt("ScrAcronym") + StrSeperator
                Session(CollGetIt("ScreenId") & "CALLED") += CollGetIt("ScrType") + StrSeperator
                Session(CollGetIt("ScreenId") & "CALLED") += CollGetIt("Mode") + StrSeperator
                Session(CollGetIt("ScreenId") & "CALLED") += CollGetIt("KeyFields")
                Session(CollGetIt("ScreenId") & "PrntTlBarAXN") = CollGetIt("Mode")
                ' With SplitLength above 1, screen types "EV" and "N" register PageType as a
                ' startup script to open a new window, and "EV" also sets evScrType; every other
                ' case redirects to PageType without ending the response.
                If CollGetIt("SplitLength") > 1 Then
                    Select Case UCase(CollGetIt("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", CollGetIt("PageType"))
                        Case Else
                            Response.Redirect(CollGetIt("PageType"), False)
                    End Select
                Else
                    Response.Redirect(CollGetIt("PageType"), False)
                End If
                'BG_369
                'Removing Module Id after getit action 
                'so that this will not be passed into application logger
                HdnPageQryStrVal.Value = hdnOldVal
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Column Collection Functions"
    ''' <summary>
    ''' ColnEntVar is an array of Collections, each holding a "NAME" and an "INNERTEXT" item. The
    ''' value is replaced by removing and re-adding the item, because Collection items cannot be
    ''' assigned in place.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        Try
            ' UBound needs ColnEntVar to be set, since this method has no Nothing check like
            ' FnRtnColValue has.
            Dim CurUBound As Integer = UBound(ColnEntVar)
            Dim Cntr As Integer
            Dim Temp As Object
            ' The loop does not stop at the first match, so every entry with this name is updated;
            ' a name that is not present leaves everything unchanged.
            For Cntr = 0 To CurUBound
                If ColnEntVar(Cntr)("NAME") = ItemName Then
                    Temp = ColnEntVar(Cntr)("INNERTEXT")
                    ColnEntVar(Cntr).Remove("INNERTEXT")
                    ' With Append the new text goes after the old one, for example "AB" plus "C"
                    ' gives "ABC"; without it the old text is dropped.
                    If Append = True Then
                        ColnEntVar(Cntr).Add(Temp + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(Cntr).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It gives "" when the array is
    ''' Nothing or the name is absent, so comparisons such as = "V" are simply False then.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then
                Dim CurUBound As Integer = UBound(ColnEntVar)
                Dim Cntr As Integer
                For Cntr = 0 To CurUBound
                    If ColnEntVar(Cntr)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(Cntr)("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Message Function"
    ''' <summary>
    ''' Returns True when the root ERRMSG element has at least one direct child named MsgType, and
    ''' False otherwise. A root with another name makes SelectSingleNode return Nothing, and the
    ''' next call then throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim ErrNode As XmlNode
        Dim XDoc As XmlDocument
        Dim XNList As XmlNodeList
        Dim NodeCount As Integer
        Try
            XDoc = New XmlDocument
            ' With no resolver, the parser does not fetch external DTDs or entities while loading
            ' the message XML.
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrXML)
            ErrNode = XDoc.SelectSingleNode("ERRMSG")
            XNList = ErrNode.SelectNodes(MsgType)
            NodeCount = XNList.Count
            If NodeCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the BTNTYPE, DEFFOCUS and DEFEVENT texts from ERRMSG/MSGBOXSET into the ByRef
    ''' arguments; a missing child element throws when its InnerText is read.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            'Captures the General Node
            Dim GenNode As XmlNode = XDoc.SelectSingleNode("ERRMSG")
            GenNode = GenNode("MSGBOXSET")
            StrBtnType = GenNode("BTNTYPE").InnerText
            StrDefFocus = GenNode("DEFFOCUS").InnerText
            StrDefEvent = GenNode("DEFEVENT").InnerText
            GenNode = Nothing
        Catch
            Throw
        End Try
    End Function

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Dim StrBtnType As String
        Dim StrDefEvent As String
        Dim StrDefFocus As String
        Dim StrScript As String
        Dim StrToolAct As String
        Dim StrCustomMsg As String
        Dim XDoc As XmlDocument
        Dim NdList As XmlNode
        Try

            XDoc = New XmlDocument
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(StrRtnErrMsg)
            NdList = XDoc.SelectSingleNode("ERRMSG")
            ' Settings given in the message XML take priority; the Select below only supplies
            ' defaults by action letter.
            If NdList.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"

                    Case "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"

                    Case "C", "A", "E"
                        ' For "C", "A" or "E" with business-rule exceptions, resource text P038 is
                        ' added after the message and a yes/no box is shown with focus on yes.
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
                        ' "CN" on a page with child pages passes resource text P039 as the custom
                        ' message and uses a yes/no box with yes as both focus and default.
                        If blnHasChildPage = True Then
                            StrCustomMsg = objTdll.FNReadResource("P039", strlang, "MSG")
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

            '---------------------------------------------------------------------------------
            'This executes the function only when the save is called with no error. 
            'So just the page is driven through the action type.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
            Else
                ' Every value placed in the FnDispMsg call is JavaScript-encoded, so quotes or
                ' line breaks in the message cannot end the string literal.
                StrScript = "<SCRIPT language='javascript'>" & "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & HttpUtility.JavaScriptStringEncode(StrDefEvent) & "','" & HttpUtility.JavaScriptStringEncode(StrCustomMsg) & "');"
                ' FnIsMsgTypeExist runs even when AfterTbAction is False, since And evaluates both
                ' sides. The screen type comes from ViewState "ScrType", else "Y" with child
                ' pages, else "N", and is stored in HdnScrType.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If ViewState("ScrType") <> Nothing Then
                        StrToolAct = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        StrToolAct = "Y"
                    Else
                        StrToolAct = "N"
                    End If
                    HdnScrType.Value = Trim(StrToolAct)
                    StrScript = StrScript + "FnAfterTBaction('" + HttpUtility.JavaScriptStringEncode(Trim(StrToolAct)) + "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ' On validation messages the toolbar letter from before the action is restored
                    ' from ViewState and the toolbar is rebuilt for the screen type.
                    ToolTxt.Value = ViewState("PreTBAction")
                    If ViewState("ScrType") <> Nothing Then
                        StrToolAct = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        StrToolAct = "Y"
                    Else
                        StrToolAct = "N"
                    End If
                    HdnScrType.Value = Trim(StrToolAct)
                    StrScript = StrScript + "objTB.Build('" + HttpUtility.JavaScriptStringEncode(Trim(StrToolAct)) + "');objTB.fnChangeTBBtn('" + HttpUtility.JavaScriptStringEncode(Trim(StrToolAct)) + "');"
                End If
                StrScript = StrScript + "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The message is kept in ViewState so a later postback can still read it.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Replaces the content of the first element named TagName with the current MSGVALUE text
    ''' followed by value, and returns the whole document as XML. For example, MSGVALUE "Saved."
    ''' with value " Proceed?" gives "Saved. Proceed?".
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim pXDoc As New XmlDocument
        Dim xtag As XmlElement
        Try
            pXDoc.XmlResolver = Nothing
            pXDoc.LoadXml(XMLStr)
            xtag = pXDoc.GetElementsByTagName(TagName).Item(0)
            ' Assigning InnerXml parses the text as markup, so tags inside the message or the
            ' added text become child nodes.
            xtag.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = pXDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the inner XML of the first element with this name at any depth; markup inside is
    ''' kept as text, and "" means no such element.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim doc As XmlDocument
        Dim Elemlist As XmlNodeList
        Try
            doc = New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(Str)
            Elemlist = doc.GetElementsByTagName(TagName)
            If Elemlist.Count > 0 Then
                FnGetTagValue = Elemlist.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Split Function"
    ''' <summary>
    ''' Picks the item at a 1-based position from a pipe-separated string. For example,
    ''' "M1|S7|Home|RW" with 2 gives "S7", and with 5 gives "" because only four items exist.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim StrSp(4) As String

            ' Split replaces the array sized above. For an empty Value it returns a single empty
            ' item, so position 1 gives "".
            StrSp = Split(Value, "|")
            If StrSp.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrSp(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "UnAuth Id"
    ''' <summary>
    ''' Passes the session's UNQID with the screen id and key fields to objUIFunctions and returns
    ''' its result unchanged.
    ''' </summary>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            FnGetUnAuthorizedId = objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
