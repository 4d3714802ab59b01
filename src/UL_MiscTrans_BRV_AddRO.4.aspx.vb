Imports System.IO
Imports System.Xml
Imports Xml = System.Xml
Imports System.Web
Imports WELNONOFRW.FRW


Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports OM_FAS.FAS
Imports DAL_FAS.FAS
Imports WELNONOFRW.FRW.TTDeveloper.StrManip

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.page
#Region "Form Level Variables"


#End Region

    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        'We put a global session variable so that, we'll know the object from where getit/hist/unauth
        'function is called -FnGetDraftAction, FnGetHistAction, FnGetUnauthAction
        Try

            Dim MnuID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim MenuPath As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim AccessRights As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            If ToolTxt.Value.Trim() = "G" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                'This subrotuine displays the respective screen with values from history records
                'populated in the controls. The data is rertived from history tables or draft table
                'depending on the request
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'Redirect for this operation
                    Session.Add(ScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                'This subrotuine displays the respective screen with values from history records
                'populated in the controls. The data is rertived from history tables or draft table
                'depending on the request
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'Redirect for this operation
                    Session.Add(ScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then
                If blnFrmShowMsg = False Then objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")

                'This subrotuine displays the respective screen with values from history records
                'populated in the controls. The data is rertived from history tables or draft table
                'depending on the request
                If FnRtnColValue("evOprtnTag") = "V" Then
                    'Redirect for this operation
                    Session.Add(ScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & AccessRights & "&MID=" & MnuID & "&SCR=" & ScrId & "&MPT=" & MenuPath & "&SCRTYP=" & StrScrType, False)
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
        End Try
    End Function
#Region " Toolbar Actions "

    Private Function FnGetIt()
        'No need to check any property
        Try
            Dim strvalue As String = Request.Form("txtGetIt").ToUpper
            'User Should press enter to select a value from AutoComplete Extender
            Dim Collection As New Collection
            Collection = objUIFunctions.FnGetItCommon(strvalue, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            If IsNothing(Collection) Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            ''before calling the target screen, set this var
            Session("BtnTriggered") = "btnGetIt"
            If Collection("HasValues") = -1 Then
                'Save the current screen values in query string
                Dim StrBkPageQryStrVal As String
                StrBkPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Collection("MnuId") + "|"
                HdnPageQryStrVal.Value += Collection("ScreenId") + "|"
                HdnPageQryStrVal.Value += Collection("MenuPath") + "|"
                HdnPageQryStrVal.Value += Collection("AccessRights")
                Session(Collection("ScreenId") & "CALLED") = Collection("ScrAcronym") + StrSeperator
                'Check the screen if it was opened in new window
                Session(Collection("ScreenId") & "CALLED") += Collection("ScrType") + StrSeperator
                Session(Collection("ScreenId") & "CALLED") += Collection("Mode") + StrSeperator
                Session(Collection("ScreenId") & "CALLED") += Collection("KeyFields")
                Session(Collection("ScreenId") & "PrntTlBarAXN") = Collection("Mode")
                'check at this point, to open in a new window.
                If Collection("SplitLength") > 1 Then
                    Select Case UCase(Collection("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", Collection("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", Collection("PageType"))
                        Case Else
                            Response.Redirect(Collection("PageType"), False)
                    End Select
                Else
                    Response.Redirect(Collection("PageType"), False)
                End If

                HdnPageQryStrVal.Value = StrBkPageQryStrVal
            End If
        Catch
            Throw
        End Try
    End Function

#End Region
#Region "Fucntion Change ColInnerText"

    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        ''This entry is added to browsers storage
        Try

            Dim intCnt, intCntr As Integer
            intCntr = UBound(ColnEntVar)
            Dim Tempstring As Object
            For intCnt = 0 To intCntr

                If ColnEntVar(intCnt)("NAME") = ItemName Then
                    Tempstring = ColnEntVar(intCnt)("INNERTEXT")
                    ColnEntVar(intCnt).Remove("INNERTEXT")
                    If Append = True Then
                        'Some times we may append values to columns like Comments, Remarks, if so
                        ColnEntVar(intCnt).Add((Tempstring + ItemValue), "INNERTEXT")
                    Else
                        ColnEntVar(intCnt).Add(ItemValue, "INNERTEXT")
                    End If
                End If

            Next
        Catch
            Throw
        End Try
    End Function

#End Region
#Region "Function Return the value with respect to tag name"
    Function FnRtnColValue(ByVal ItemName As String) As String
        Try

            FnRtnColValue = ""
            Dim intCnt, intCntr As Integer
            If IsNothing(ColnEntVar) = False Then
                intCntr = UBound(ColnEntVar)
                For intCnt = 0 To intCntr

                    If ColnEntVar(intCnt)("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intCnt)("INNERTEXT")
                        Exit Function
                    End If

                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region " Msg Box Settings "
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        'Check Whether BR Exceptions are exist.
        'If Exist then Call ShowMsg with yesno msg box
        'If Not Exist then Call ShowMsg with ok msg box .Because already called showmsg with defaults

        Try
            Dim xdoc As New XmlDocument
            Dim nodeCount As Integer
            Dim xElement As Xml.XmlNode
            xdoc.LoadXml(StrXML)
            xElement = xdoc.SelectSingleNode("ERRMSG")
            nodeCount = xElement.SelectNodes(MsgType).Count
            If nodeCount > 0 Then FnIsMsgTypeExist = True
        Catch
            Throw
        End Try
    End Function
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, _
    ByRef StrBtnType As String, _
    ByRef StrDefFocus As String, _
    ByRef StrDefEvent As String)

        Try
            Dim xElement As Xml.XmlElement
            xElement = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = xElement("BTNTYPE").InnerText
            StrDefFocus = xElement("DEFFOCUS").InnerText
            StrDefEvent = xElement("DEFEVENT").InnerText
            xElement = Nothing
        Catch
            Throw
        End Try
    End Function
#End Region

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        'We have hard coded all the toolbar messages in dbo.Messages table
        'we are fetching those messages and building xml as like application error messages
        'We are reusing the messaging framewrok
        ' AfterTbAction=true ::::: dont call tb_build if action comes from showmsgbox in a process from tb_click()
        'AfterTbAction=false ::::: call tb_build  if action comes from showmsgbox after tb_build event (TB action)
        Try
            Dim StrDefEvent As String
            Dim StrBtnType As String
            Dim StrDefFocus As String
            Dim xdoc As New XmlDocument
            Dim xElement As Xml.XmlNode
            Dim StrMsgFC As String
            ''Load Error String that is returned by ProcessXML
            xdoc.LoadXml(StrRtnErrMsg)
            xElement = xdoc.SelectSingleNode("ERRMSG")


            'If msgboxsettings file exist in xml then Call fnMsgBoxSettings  
            If xElement.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(xdoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                'If msgboxsettins file does not present in xml then set default msgbox settings 
                'This will be followed in sp_GetMsgDescription_Set Procedure
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A", "E"
                        'If type of message is BRExceptions then showbox with yesno
                        Dim blnBRExp As Boolean
                        blnBRExp = fnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))
                        If blnBRExp = True Then
                            StrRtnErrMsg = fnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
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
                            StrMsgFC = objTdll.FNReadResource("P039", strlang, "MSG")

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
            ''If Error Msg String is Empty, Then no Messages are returned from XML
            'If the messages found then display the same to user
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()
            Else
                Dim StrMsg As String

                StrMsg = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & StrBtnType & "', 'Alert',true,'" & StrDefFocus & "','" & StrDefEvent & "','" & HttpUtility.JavaScriptStringEncode(StrMsgFC) & "');"

                If AfterTbAction = True And fnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    Dim ScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If

                    HdnScrType.Value = Trim(ScrType)
                    StrMsg += "FnAfterTBaction('" & Trim(ScrType) & "');"
                ElseIf fnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
                    ToolTxt.Value = ViewState("PreTBAction")
                    Dim ScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If
                    HdnScrType.Value = Trim(ScrType)
                    StrMsg += "objTB.Build('" & Trim(ScrType) & "');" & _
                              "objTB.fnChangeTBBtn('" & Trim(ScrType) & "');"
                End If
                StrMsg += "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrMsg)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function

#Region " Value for ValueElement from XML "
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim xDoc As New XmlDocument
            Dim ElementOne As XmlElement

            xDoc.LoadXml(XMLStr)
            ElementOne = xDoc.GetElementsByTagName(TagName).Item(0)
            'Setting the value
            ElementOne.InnerXml = (FnGetTagValue(XMLStr, "MSGVALUE") + value)

            Return xDoc.InnerXml
        Catch
            Throw
        End Try

    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try

            Dim xdoc As New Xml.XmlDocument
            Dim xmlNodeList As Xml.XmlNodeList
            xdoc.LoadXml(Str)
            'Get the Xml nodes
            xmlNodeList = xdoc.GetElementsByTagName(TagName)
            If xmlNodeList.Count > 0 Then Return xmlNodeList.Item(0).InnerXml Else Return ""
        Catch
            Throw
        End Try
    End Function
#End Region

    Private Function FnRetPageHdnVal(ByVal Value As String, _
    ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        '--Str Format: MenuId + "|" + ScreenId + "|" + MenuPath + "|" + AccessRights
        '--1 - For MenuId      2 - for ScreenId       3 -for MenuPath       4-for AccessRights
        Try

            Dim arrStr(4) As String
            arrStr = Split(Value, "|")
            If arrStr.Length >= ForMenuOrScreenOrPathOrRights Then
                Return arrStr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
        Catch
            Throw
        End Try
    End Function

#Region "Unauthorised Fnctions"
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try
            'ByVal Value As String 
            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
