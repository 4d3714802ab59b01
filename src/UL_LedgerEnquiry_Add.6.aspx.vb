#Region " System Imports "
Imports System.Web
Imports System.Web.HttpUtility
Imports System.EventArgs
Imports System.Xml.Xsl
Imports System.Xml
Imports System.Web.HttpServerUtility
Imports System.Security.Cryptography
#End Region

#Region " Custom Imports "
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports System.Web.HttpApplication
Imports System.Web.SessionState.HttpSessionState
#End Region

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add : Inherits System.Web.UI.Page
    ' Here ColnEntVar is a Collection array variable used to store all the fields binded to Screen
    ' in COlection variable.
    ' It contains the fields those are all visible on Screen And the fields those are not visible but which we want
    ' to Maintain in Storage.

    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)

        Try

            Dim StrMenuId As String
            Dim StrAcr As String
            Dim StrMPath As String
            Dim StrScrId As String

            StrMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim = "G" Then
                'Insert Audit
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft") 'Global Constant: DateFormat
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then ' Means It is a child Page
                    Session.Add(StrScrId & "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "G")
                    ProcGetDraftAction() 'Call To GetDraft ProcAction
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession()
                End If

            ElseIf ToolTxt.Value.Trim = "H" Then
                'Insert Audit
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History") 'Global Constant: DateFormat
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(StrScrId & "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession() ' It assigns required fields value to session variables to be use in another screen.
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "H")
                    ProcGetHistoryAction()
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession() ' It assigns required fields value to session variables to be use in another screen.
                End If

            ElseIf ToolTxt.Value.Trim = "U" Then
                'Insert Audit
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised") 'Global Constant: DateFormat
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then ' Means It is a child Page
                    Session.Add(StrScrId & "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession()
                    If IsChildPage = True Then
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName & "?ACR=" & StrAcr & "&MID=" & StrMenuId & "&SCR=" & StrScrId & "&MPT=" & StrMPath, False)
                    End If
                Else
                    FnChangeColValues("evOprtnTag", "U")
                    ProcGetUnauthorised()
                    AsgnEntColintoStorage() ' It assigns all entered Values to Storage variable
                    AsgnDsfldsintoSession() ' It assigns required fields value to session variables to be use in another screen.
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

	Private Function FnGetIt()
        Try
            Dim strGetItVal As String = Request.Form("txtGetIt").ToUpper

            Dim RetColln As New Collection
            RetColln = objUIFunctions.FnGetItCommon(strGetItVal, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' It returns menuid, screenid, ScrAcronym,Menu Path and Screen Type in the collection
            If IsNothing(RetColln) Then
                SetFocus("txtGetIt")
                Exit Function
            End If

            'Reset session varibales.
            Session("BtnTriggered") = "btnGetIt"

            If RetColln("HasValues") = -1 Then

                Dim CurrentMenuPath As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = RetColln("MnuId") + "|"
                HdnPageQryStrVal.Value += RetColln("ScreenId") + "|"
                HdnPageQryStrVal.Value += RetColln("MenuPath") + "|"
                HdnPageQryStrVal.Value += RetColln("AccessRights")


                Session.Item(RetColln("ScreenId") & "CALLED") = RetColln("ScrAcronym") + StrSeperator
                Session.Item(RetColln("ScreenId") & "CALLED") += RetColln("ScrType") + StrSeperator

                Session.Item(RetColln("ScreenId") & "CALLED") += RetColln("Mode") + StrSeperator

                Session.Item(RetColln("ScreenId") & "CALLED") += RetColln("KeyFields")

                Session.Item(RetColln("ScreenId") & "PrntTlBarAXN") = RetColln("Mode")


                If RetColln("SplitLength") > 1 Then
                    Select Case UCase(RetColln("ScrType"))
                        Case "EV"
                            Session("evScrType") = "EV"
                            RegisterStartupScript("OpenNewWindow", RetColln("PageType"))
                        Case "N"
                            RegisterStartupScript("OpenNewWindow", RetColln("PageType"))
                        Case Else
                            Response.Redirect(RetColln("PageType"), False)
                    End Select
                Else
                    Response.Redirect(RetColln("PageType"), False)
                End If




                HdnPageQryStrVal.Value = CurrentMenuPath

            End If


        Catch
            Throw
        End Try
    End Function


    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)

        Try
            ' Checked - No Need to do any changes.
            Dim intUBound As Integer = UBound(ColnEntVar)

            Dim intLoopCtr As Integer
            For intLoopCtr = 0 To intUBound
                If ColnEntVar(intLoopCtr).Item("NAME") = ItemName Then
                    Dim existingString As Object = ColnEntVar(intLoopCtr).Item("INNERTEXT")
                    ColnEntVar(intLoopCtr).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(intLoopCtr).Add(existingString + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(intLoopCtr).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Function


    Public Function FnRtnColValue(ByVal ItemName As String) As String

        Try
            ' Checked - No Need to do any changes.
            ' Return a argument Value on the value of IteamName 
            ' Here This function returns the value of particular Entity Id or Attibute Id.
            Dim intLoopCtr As Integer

            FnRtnColValue = ""
            If Not IsNothing(ColnEntVar) Then

                Dim intUBound As Integer = UBound(ColnEntVar)

                For intLoopCtr = 0 To intUBound
                    If ColnEntVar(intLoopCtr).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(intLoopCtr).Item("INNERTEXT")
                        Exit For
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
    '*******Code Start : Changes for MessageBox Settings***********
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim XDoc As New XmlDocument
            XDoc.LoadXml(StrXML)
            Dim ChkNode As XmlNode

            ChkNode = XDoc.SelectSingleNode("ERRMSG")

            Dim intMsgcount As Integer = ChkNode.SelectNodes(MsgType).Count

            If intMsgcount > 0 Then
                Return True
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim XNode As XmlElement
            XNode = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")

            StrBtnType = XNode("BTNTYPE").InnerText
            StrDefFocus = XNode("DEFFOCUS").InnerText
            StrDefEvent = XNode("DEFEVENT").InnerText
            XNode = Nothing
        Catch
            Throw
        End Try
    End Function
    '*******Code End : Changes for MessageBox Settings*************

    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Try
            Dim StrMsgFunCall As String
            Dim strToolBar As String 'Parameter pass to Datagrid Show Msg JS
            Dim MsgNode As XmlNode
            Dim XDoc As New XmlDocument

            XDoc.LoadXml(StrRtnErrMsg)
            MsgNode = XDoc.SelectSingleNode("ERRMSG")

            'Custom Messageboxsettings code Start
            Dim strDefFocus As String
            Dim strDefEvent As String
            Dim strBtnType As String
            Dim strMsgAfterBtnEvent As String


            If MsgNode.SelectNodes("MSGBOXSET").Count > 0 Then
                FnMsgBoxSettings(XDoc, strBtnType, strDefFocus, strDefEvent)

            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "CN", "AP"
                        'F - Save , V - Save and View, D - Discard Draft
                        ' N - None, M - Modification, R - Remarks
                        'H-History , G- Get Draft,U-Unauthorized
                        'PB-Print Button Actions, Z- Multi Print ,CN - Submit For confirmation
                        'AfterSuccessfullDBAction We are showing a messagebox of syatem message
                        strBtnType = "ok"
                        strDefFocus = "ok"
                        strDefEvent = "ok"
                    Case "C", "A", "E"
                        'C - Delete, A-Authorize, E-Reject

                        '*******Code Start : Changes for MessageBox Settings*************
                        ' Veriable Defined in subs
                        Dim blnMsgTypeExist As Boolean
                        ' -------------------------

                        blnMsgTypeExist = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))

                        If blnMsgTypeExist = True Then
                            'When BRExceptions in Messages
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            strBtnType = "yesno"
                            strDefFocus = "yes"
                            strDefEvent = "no"
                        Else
                            'Other Messages other than BRExceptions
                            strBtnType = "ok"
                            strDefFocus = "ok"
                            strDefEvent = "ok"
                            '*******Code End : Changes for MessageBox Settings*************
                        End If
                End Select
            End If

            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                'If No Record Exist in Reject Menu
                FnRetriveFromDs()
                Exit Function
            Else

                StrMsgFunCall = "<SCRIPT language='javascript'>FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & strBtnType & "', 'Alert',true,'" & strDefFocus & "','" & strDefEvent & "');"
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then

                    'If ChangeTBAction is enabled and Successfull DB got in Storage and
                    'after message in clicked then only we call this function - FnAfterTBaction

                    Dim strScrTyp As String
                    If ViewState("ScrType") <> Nothing Then
                        strScrTyp = ViewState("ScrType")

                    Else
                        If blnHasChildPage Then
                            strScrTyp = "Y"
                        Else
                            strScrTyp = "N"
                        End If

                    End If
                    HdnScrType.Value = Trim(strScrTyp)
                    StrMsgFunCall = StrMsgFunCall & "FnAfterTBaction('" & Trim(strScrTyp) & "');"


                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                    'If ChangeTBAction is Disabled then ChnageTBstrtup added in toolbar
                    'When Validation Msg comes from Storage then Tbaction was ToolTxt and
                    'When that validation resolved then TbAction shouldbe PreTbAction
                    ToolTxt.Value = ViewState("PreTBAction")
                    Dim strScrTyp As String
                    If ViewState("ScrType") <> Nothing Then
                        strScrTyp = ViewState("ScrType")

                    Else
                        If blnHasChildPage Then
                            strScrTyp = "Y"
                        Else
                            strScrTyp = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(strScrTyp)
                    StrMsgFunCall = StrMsgFunCall & "objTB.Build('" & Trim(strScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(strScrTyp) & "');"

                End If

                StrMsgFunCall = StrMsgFunCall & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrMsgFunCall)
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
                Exit Function
            End If

        Catch
            Throw
        End Try
    End Function
    
 Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        ' The paramere TagName is the Tag Where we want to set the value. And XMLStr is the xml string
        ' In which we want to set tag value
        Try
            Dim XDOC As New XmlDocument
            XDOC.LoadXml(XMLStr)

            Dim XNode As XmlElement
            XNode = XDOC.GetElementsByTagName(TagName) (0)

            XNode.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value

            FnSetTagValue = XDOC.InnerXml
        Catch

            Throw

        End Try
    End Function

    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        ' The paramere TagName is the Tag whose value we want to get. And Str is the xml string
        ' From which we want to get tag value
        Try
            Dim XDOC As New XmlDocument
            XDOC.LoadXml(Str)

            Dim XList As XmlNodeList
            XList = XDOC.GetElementsByTagName(TagName)

            If XList.Count > 0 Then

                FnGetTagValue = XList(0).InnerXml
            Else
                Return ""

            End If
           
        Catch

            Throw

        End Try
    End Function
 
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try

            Dim StrSplit(4) As String
            StrSplit = Split(Value, "|")
            If StrSplit.Length >= ForMenuOrScreenOrPathOrRights Then
                Return StrSplit(ForMenuOrScreenOrPathOrRights - 1)
            Else
                Return ""
            End If
           
        Catch
            Throw
        End Try
    End Function
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Try

            Return objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)

        Catch
            Throw
        End Try
    End Function


 Private Function FnInitScrSessions()
        Try
            Dim StrTmp As String
            StrTmp = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then

                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"

            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrTmp, 1) & "|"

            End If



            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrTmp, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrTmp, 3) & "|"
            End If


            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(StrTmp, 4)
            End If

            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If


        Catch
            Throw
        End Try
    End Function


End Class
End Namespace
