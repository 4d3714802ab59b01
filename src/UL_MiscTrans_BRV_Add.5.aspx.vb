Option Strict Off
Option Explicit On

Imports WELNONOFRW.FRW
Imports System.Xml

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

#Region "Toolbar Actions(GetDraft,History,GetItems,GetUnauthorisedItems"

    ''' <summary>
    ''' Handles one toolbar request at a time, taking the code from ToolTxt: G (GetDraft), H
    ''' (History) or U (GetUnauthorised). Each request writes an audit entry, sets the evOprtnTag
    ''' entry in ColnEntVar and saves that state. It then redirects to StrAddPageName or runs the
    ''' matching procedure on this page. Other members resolve a typed screen code into a redirect
    ''' or a new window, read and write the NAME/INNERTEXT entries of ColnEntVar, and build the
    ''' client alert script from the ERRMSG XML in StrRtnErrMsg. They all share HdnPageQryStrVal, a
    ''' pipe-delimited "menu|screen|path|rights" string that FnRetPageHdnVal reads by 1-based
    ''' position.
    ''' </summary>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim MenuId As String
            Dim ScreenID As String
            Dim MenuPath As String
            Dim AccessRight As String

            MenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ScreenID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            MenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            AccessRight = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then

                ' blnFrmShowMsg is True when this runs again after a message has been shown, so
                ' the audit entry is written only once per user action.
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If

                ' When the current tag is "V", the action is not run here; the chosen code is
                ' saved in Session under the screen id plus "CALLED", and the page is reloaded
                ' through StrAddPageName with the same query values.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "G")
                    ' The tag is changed before AsgnEntColintoStorage and AsgnDsfldsintoSession,
                    ' so the saved state already carries the new action when the redirected page
                    ' reads it.
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ' Child pages add CHILD=YES to the query string; otherwise both URLs are the
                    ' same.
                    If IsChildPage Then
                        ' Passing False to Redirect lets the rest of the request finish instead of
                        ' ending it with an abort exception.
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType, False)
                    End If
                Else
                    ' Outside "V" the procedure runs on this page, and the state is stored only
                    ' after ProcGetDraftAction has run.
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim() = "H" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                ' Same pattern as GetDraft, storing "H" in Session and the tag and running
                ' ProcGetHistoryAction when not in "V".
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If


            ElseIf ToolTxt.Value.Trim() = "U" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If
                ' Same pattern again for "U", with ProcGetUnauthorised as the procedure run on
                ' this page.
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScreenID & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccessRight + "&MID=" + MenuId + "&SCR=" + ScreenID + "&MPT=" + MenuPath + "&SCRTYP=" + StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If

            End If


        Catch
            ' Exceptions are rethrown unchanged, keeping their stack trace, so the caller deals
            ' with them.
            Throw
        End Try

    End Function

#End Region

#Region " Get Item Button Click Event"
    ''' <summary>
    ''' Resolves the code posted in txtGetIt, upper-cased, against the current screen id, user and
    ''' job role, then sends the user to the resolved screen.
    ''' </summary>
    Private Function FnGetIt()
        Dim StrGetIt As String

        Try
            StrGetIt = Request.Form("txtGetIt").ToUpper()
            Dim objCurrentCol As New Collection
            objCurrentCol = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

            ' A Nothing result puts focus back on the input box and stops; no session values are
            ' set.
            If IsNothing(objCurrentCol) = True Then SetFocus("txtGetIt") : Exit Function
            Session("BtnTriggered") = "btnGetIt"

            ' HasValues is compared with -1, the integer value of True in VB.
            If objCurrentCol("HasValues") = -1 Then

                Dim HoldHdnVal As String
                ' The hidden value is overwritten with the target screen's menu, screen, path and
                ' rights while the session entries are built. It is restored at the end, so this
                ' page keeps its own values.
                HoldHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = objCurrentCol("MnuId") + "|"
                HdnPageQryStrVal.Value += objCurrentCol("ScreenId") + "|"
                HdnPageQryStrVal.Value += objCurrentCol("MenuPath") + "|"
                HdnPageQryStrVal.Value += objCurrentCol("AccessRights")

                ' The target screen gets a single session string: acronym, screen type, mode and
                ' key fields joined by StrSeperator, plus the mode under the "PrntTlBarAXN" key.
                Session(objCurrentCol("ScreenId") & "CALLED") = objCurrentCol("ScrAcronym") + StrSeperator
                Session(objCurrentCol("ScreenId") & "CALLED") += objCurrentCol("ScrType") + StrSeperator
                Session(objCurrentCol("ScreenId") & "CALLED") += objCurrentCol("Mode") + StrSeperator
                Session(objCurrentCol("ScreenId") & "CALLED") += objCurrentCol("KeyFields")
                Session(objCurrentCol("ScreenId") & "PrntTlBarAXN") = objCurrentCol("Mode")

                ' When SplitLength is above 1, types EV and N open PageType in a new window
                ' through a startup script, and EV also sets evScrType. Every other type, and any
                ' SplitLength of 1 or less, redirects in this window.
                If objCurrentCol("SplitLength") > 1 Then
                    Select Case UCase(objCurrentCol("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", objCurrentCol("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", objCurrentCol("PageType"))
                        Case Else
                            Response.Redirect(objCurrentCol("PageType"), False)
                    End Select
                Else
                    Response.Redirect(objCurrentCol("PageType"), False)
                End If
                ' Redirects here also pass False, so this restore still runs before the response
                ' ends.
                HdnPageQryStrVal.Value = HoldHdnVal

            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Added on 17-12-2007 for Handling Collection Entity Values in All Cases "

    ''' <summary>
    ''' Every entry whose NAME equals ItemName is updated, not only the first. If no entry matches,
    ''' nothing changes. INNERTEXT is removed and added again because items of a VB Collection
    ''' cannot be assigned in place.
    ''' </summary>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)

        Dim CounI As Integer
        Dim StrOldValue As Object
        Try
            With Me
                For CounI = 0 To UBound(.ColnEntVar)
                    If .ColnEntVar(CounI)("NAME") = ItemName Then
                        StrOldValue = .ColnEntVar(CounI)("INNERTEXT")
                        .ColnEntVar(CounI).Remove("INNERTEXT")
                        ' With Append the new text follows the old one, e.g. old "AB" and
                        ' ItemValue "C" give "ABC".
                        If Append Then
                            .ColnEntVar(CounI).Add(StrOldValue + ItemValue, "INNERTEXT")
                        Else
                            .ColnEntVar(CounI).Add(ItemValue, "INNERTEXT")
                        End If
                    End If
                Next
            End With
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. Returns "" when ColnEntVar is
    ''' Nothing or no entry matches.
    ''' </summary>
    Function FnRtnColValue(ByVal ItemName As String) As String
        FnRtnColValue = ""
        Dim CounI As Integer
        Dim UboundColn As Integer
        Try
            If Not IsNothing(ColnEntVar) Then
                UboundColn = UBound(ColnEntVar)
                For CounI = 0 To UboundColn
                    If ColnEntVar(CounI)("NAME") = ItemName Then
                        Return ColnEntVar(CounI)("INNERTEXT")
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

#Region " Message ReLated Code Here "
    ''' <summary>
    ''' Reports whether the ERRMSG root has at least one direct child element named MsgType. Callers
    ''' pass upper-case names such as "BREXCEPTIONS", "PROCESS" and "VALIDATIONS". If there is no
    ''' ERRMSG root, SelectSingleNode returns Nothing and the count call throws.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim localXmlDoc As XmlDocument
        Dim LocalXmlnode As XmlNode
        Dim ChildNodeCount As Integer
        Try
            localXmlDoc = New XmlDocument
            ' With XmlResolver set to Nothing, LoadXml does not fetch external DTDs or entities
            ' referenced by the message string.
            localXmlDoc.XmlResolver = Nothing
            localXmlDoc.LoadXml(StrXML)
            LocalXmlnode = localXmlDoc.SelectSingleNode("ERRMSG")
            ChildNodeCount = LocalXmlnode.SelectNodes(MsgType).Count
            If ChildNodeCount > 0 Then FnIsMsgTypeExist = True Else FnIsMsgTypeExist = False
        Catch
            Throw
        End Try
    End Function
    'Function added to fetch the settings values like msg box buttons,default focus on button and default button at the time of displaying of mesage in them sg box
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim xmlnod As XmlElement
            ' The results are passed back through the three ByRef strings. ERRMSG/MSGBOXSET needs
            ' BTNTYPE, DEFFOCUS and DEFEVENT children; if one is missing, Item returns Nothing and
            ' reading InnerText throws.
            xmlnod = XDoc.SelectSingleNode("ERRMSG").Item("MSGBOXSET")
            StrBtnType = xmlnod.Item("BTNTYPE").InnerText
            StrDefFocus = xmlnod.Item("DEFFOCUS").InnerText
            StrDefEvent = xmlnod.Item("DEFEVENT").InnerText
            xmlnod = Nothing
        Catch
            Throw
        End Try

    End Function

    'Reading the Error File with help of Resource File
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False) ' M,E,X,A,C,P,Z
        Try
            Dim xmlNode As XmlNode
            Dim localXmlDoc As XmlDocument
            Dim StrAlert As String
            Dim StrTBAction As String
            Dim Btntype As String
            Dim Def_Focus As String
            Dim Box_Action As String
            Dim StrChildPageConfirmation As String

            'Fetch all the Error Messages
            localXmlDoc = New XmlDocument
            localXmlDoc.XmlResolver = Nothing
            localXmlDoc.LoadXml(StrRtnErrMsg)
            xmlNode = localXmlDoc.SelectSingleNode("ERRMSG")
            'if the xml node conatins the childnode MSGBOXSET which help to create the structure & custom behaviour of the msgox then this  block is eecuted only
            Dim blnIsExcep As Boolean
            ' Settings in a MSGBOXSET element take priority; the Select below only picks defaults
            ' from the action code when that element is absent.
            If xmlNode.SelectNodes("MSGBOXSET").Count > 0 Then
                'This function help to fetch the values like msg box buttons,default focus on button and default button at the time of displaying of mesage in them sg box
                FnMsgBoxSettings(localXmlDoc, Btntype, Def_Focus, Box_Action)
            Else
                Select Case Action
                    ' Action codes listed here always get a single OK button.
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        Btntype = "ok" : Def_Focus = "ok" : Box_Action = "ok"
                    Case "C", "A", "E"
                        ' For C, A and E, a BREXCEPTIONS element turns the alert into a yes/no
                        ' question. Resource P038 is appended to MSGVALUE, focus goes to yes, and
                        ' the default event is no.
                        blnIsExcep = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If blnIsExcep Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            Btntype = "yesno" : Def_Focus = "yes" : Box_Action = "no"
                        Else
                            Btntype = "ok" : Def_Focus = "ok" : Box_Action = "ok"
                        End If
                    Case "CN"
                        ' CN asks for confirmation only when the page has a child page; the text
                        ' of resource P039 becomes the last argument of FnDispMsg.
                        If blnHasChildPage Then
                            StrChildPageConfirmation = objTdll.FNReadResource("P039", strlang, "MSG")
                            Btntype = "yesno" : Def_Focus = "yes" : Box_Action = "yes"
                        Else
                            Btntype = "ok" : Def_Focus = "ok" : Box_Action = "ok"
                        End If

                End Select
            End If

            ' An E action with an empty MSGVALUE shows no message and calls FnRetriveFromDs
            ' instead. VB And evaluates both sides, so FnGetTagValue runs for every action.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                Dim strScript As String
                ' Every value is passed through JavaScriptStringEncode, so quotes or line breaks
                ' in the message cannot end the single-quoted script arguments early.
                strScript = "<SCRIPT language='javascript'>FnDispMsg('" + System.Web.HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + System.Web.HttpUtility.JavaScriptStringEncode(Btntype) + "', 'Alert',true,'" + System.Web.HttpUtility.JavaScriptStringEncode(Def_Focus) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(Box_Action) + "','" + System.Web.HttpUtility.JavaScriptStringEncode(StrChildPageConfirmation) + "');"

                ' After a toolbar action with a PROCESS message, the toolbar mode comes from
                ' ViewState ScrType when set. Without it, the mode is "Y" for pages with a child
                ' page and "N" otherwise. The mode is kept in HdnScrType and passed to
                ' FnAfterTBaction.
                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then

                    If Me.ViewState("ScrType") <> Nothing Then
                        StrTBAction = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        StrTBAction = "Y"
                    Else
                        StrTBAction = "N"
                    End If

                    HdnScrType.Value = Trim(StrTBAction)

                    strScript += "FnAfterTBaction('" & Trim(StrTBAction) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrTBAction = Me.ViewState("ScrType")
                    ElseIf blnHasChildPage Then
                        StrTBAction = "Y"
                    Else
                        StrTBAction = "N"
                    End If
                    HdnScrType.Value = Trim(StrTBAction)
                    strScript += "objTB.Build('" & Trim(StrTBAction) & "');objTB.fnChangeTBBtn('" & Trim(StrTBAction) & "');"
                End If
                strScript += "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", strScript)

                ' The final message, including any P038 text appended above, is kept in ViewState
                ' for the next postback.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

#Region "functions for setting values"
    ''' <summary>
    ''' Finds the first element named TagName anywhere in the document and sets its InnerXml to the
    ''' current MSGVALUE content plus value. MSGVALUE "Rate missing" with value " Continue?" gives
    ''' "Rate missing Continue?". The value is parsed as XML markup, and the whole document is
    ''' returned as a string.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim Err_XmlDoc As XmlDocument
        Dim Err_XmlNode As XmlElement
        Dim msgVal As String
        Try
            Err_XmlDoc = New XmlDocument
            Err_XmlDoc.XmlResolver = Nothing
            Err_XmlDoc.LoadXml(XMLStr)
            Err_XmlNode = Err_XmlDoc.GetElementsByTagName(TagName).Item(0)
            msgVal = FnGetTagValue(XMLStr, "MSGVALUE")
            Err_XmlNode.InnerXml = msgVal & value
            Return Err_XmlDoc.InnerXml
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the InnerXml of the first matching element, so child markup is kept. Returns "" when
    ''' the tag does not occur.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim Err_XmlDoc As XmlDocument
        Dim Err_XmlNodeList As XmlNodeList
        Try
            Err_XmlDoc = New XmlDocument
            Err_XmlDoc.XmlResolver = Nothing
            Err_XmlDoc.LoadXml(Str)
            Err_XmlNodeList = Err_XmlDoc.GetElementsByTagName(TagName)
            If Err_XmlNodeList.Count > 0 Then
                Return Err_XmlNodeList.Item(0).InnerXml
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Position is 1-based: with "M1|S2|P3|R4", 2 returns "S2" and 5 returns "" because only four
    ''' parts exist. A position of 0 or less indexes below the array and throws.
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim HdnValues() As String
            ReDim HdnValues(4)
            HdnValues = Split(Value, "|")
            If HdnValues.Length >= ForMenuOrScreenOrPathOrRights Then
                Return HdnValues(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If

        Catch
            Throw
        End Try
    End Function
#End Region
#Region " Code added to show the UnAuthorized Screen "
    ''' <summary>
    ''' Passes the session's UNQID with the screen id and key fields to objUIFunctions and returns
    ''' whatever it gives back.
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
