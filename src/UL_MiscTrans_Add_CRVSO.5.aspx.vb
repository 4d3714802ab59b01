Imports WELNONOFRW.FRW
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Drawing
Imports System.Web.HttpServerUtility
Imports System.Xml
Imports System.xml.XmlElement
Imports System.xml.XmlNode
Imports System.xml.XmlDocument
Imports System.xml.XmlNodeList
Imports System.Web.UI.adapters


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits System.Web.UI.Page

    'Indian Language Implementation (H) - Starts
    'Indian Language Implementation (H) - Ends

    'Purpose : It is developed for executing common transaction toolbar actions

#Region "EVRIREX Toolbar Related"
    ''' <summary>
    ''' This function is used to Do the Actual  Action(Like Hist/Unauth/Draft/Before create a New record)
    ''' on CLIENT SIDE Toolbar click in WebPage 
    ''' </summary>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnGHUToolBarAction()
    ''' Input Parameters:	<B></B>Action, blnFrmShowMsg
    ''' </remarks>
    Private Function FnGHUToolBarAction(ByVal Action As String, Optional ByVal blnFrmShowMsg As Boolean = False)
        Try
            Dim MnuId As String
            Dim ScrId As String
            Dim MPT As String
            Dim AccRights As String

            'Setting  values for all buttons -Start (User click event)
            MnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            MPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            AccRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            If ToolTxt.Value.Trim() = "G" Then
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetDraft")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then 'Add
                    Session.Add(ScrId + "CALLED", "G")
                    FnChangeColValues("evOprtnTag", "G")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "G")
                    Call ProcGetDraftAction()
                    Call AsgnEntColintoStorage()

                    Call AsgnDsfldsintoSession()

                End If
            ElseIf ToolTxt.Value.Trim() = "H" Then 'History
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "History")
                End If
                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrId + "CALLED", "H")
                    FnChangeColValues("evOprtnTag", "H")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "H")
                    Call ProcGetHistoryAction()
                    Call AsgnEntColintoStorage()

                    Call AsgnDsfldsintoSession()

                End If
            ElseIf ToolTxt.Value.Trim() = "U" Then 'Unauthorised
                If Not blnFrmShowMsg Then
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "GetUnauthorised")
                End If

                If FnRtnColValue("evOprtnTag") = "V" Then
                    Session.Add(ScrId + "CALLED", "U")
                    FnChangeColValues("evOprtnTag", "U")
                    Call AsgnEntColintoStorage()
                    Call AsgnDsfldsintoSession()
                    If IsChildPage Then
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrAddPageName + "?ACR=" + AccRights + "&MID=" + MnuId + "&SCR=" + ScrId + "&MPT=" + MPT + "&SCRTYP=" + StrScrType, False)
                    End If

                Else
                    FnChangeColValues("evOprtnTag", "U")
                    Call ProcGetUnauthorised()
                    Call AsgnEntColintoStorage()

                    Call AsgnDsfldsintoSession()

                End If

            End If

        Catch
            Throw

        Finally

        End Try

    End Function


#End Region

#Region "GetIt Related"
    ''' <summary>
    ''' Redirects To the Page from given Item value in Text Box
    ''' </summary>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnGetIt()
    ''' </remarks>
    Private Function FnGetIt()
        Try

            Dim StrGetIt As String
            Dim ScrHT As Collection
            Dim StrNavPath As String

            StrGetIt = Request.Form("txtGetIt").ToUpper()
            ScrHT = New Collection

            ScrHT = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))

            If IsNothing(ScrHT) = True Then
                SetFocus("txtGetIt")
            Else

                Session("BtnTriggered") = "btnGetIt"
                If (ScrHT("HasValues") = -1) Then
                    StrNavPath = HdnPageQryStrVal.Value
                    '(Page_ID|ScreenName|MenuName|AccRights)

                    HdnPageQryStrVal.Value = ScrHT("MnuId") + "|"
                    HdnPageQryStrVal.Value += ScrHT("ScreenId") + "|"
                    HdnPageQryStrVal.Value += ScrHT("MenuPath") + "|"
                    HdnPageQryStrVal.Value += ScrHT("AccessRights")

                    Session(ScrHT("ScreenId") & "CALLED") = ScrHT("ScrAcronym") + StrSeperator
                    Session(ScrHT("ScreenId") & "CALLED") += ScrHT("ScrType") + StrSeperator
                    Session(ScrHT("ScreenId") & "CALLED") += ScrHT("Mode") + StrSeperator
                    Session(ScrHT("ScreenId") & "CALLED") += ScrHT("KeyFields")

                    Session(ScrHT("ScreenId") & "PrntTlBarAXN") = ScrHT("Mode")

                    If ScrHT("SplitLength") > 1 Then
                        Select Case UCase(ScrHT("ScrType"))
                            Case "EV"
                                Session("evScrType") = "EV"
                                RegisterStartupScript("OpenNewWindow", ScrHT("PageType"))
                            Case "N"
                                RegisterStartupScript("OpenNewWindow", ScrHT("PageType"))
                            Case Else
                                Response.Redirect(ScrHT("PageType"), False)

                        End Select

                    Else
                        Response.Redirect(ScrHT("PageType"), False)
                    End If
                    HdnPageQryStrVal.Value = StrNavPath
                    '('Page_ID|ScreenName|MenuName|AccRights)

                End If
            End If
        Catch
            Throw
        Finally

        End Try
    End Function

#End Region

#Region "Former frwColFunctions"
    ''' <summary>
    ''' This function is used to change the Value in collection passed.
    ''' </summary>
    ''' <param name="ItemName">item name</param>
    ''' <param name="ItemValue">item value</param>
    ''' <param name="Append">boolean value. ( Default Value is false )</param>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnChangeColValues()
    ''' Input Parameters:	<B></B>string ItemName , string ItemValue, boolean Append 
    ''' </remarks>
    Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False)
        'This Function  is used for Change the value of a BO property in the array of collections
        Dim IndexCl As Integer
        Dim StrTxt As Object
        Dim aCol As Integer

        Try
            aCol = UBound(ColnEntVar)
            For IndexCl = 0 To aCol
                If ColnEntVar(IndexCl).Item("NAME") = ItemName Then
                    StrTxt = ColnEntVar(IndexCl).Item("INNERTEXT")
                    ColnEntVar(IndexCl).Remove("INNERTEXT")
                    If Append Then
                        ColnEntVar(IndexCl).Add(StrTxt + ItemValue, "INNERTEXT")
                    Else
                        ColnEntVar(IndexCl).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next
        Catch
            Throw
        Finally

        End Try

    End Function

    ''' <summary>
    ''' This function is used to Retrive the Value in collection passed.
    ''' </summary>
    ''' <param name="ItemName">item name</param>
    ''' <returns>
    ''' This function returns a string value associated with property name passed 
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnRtnColValue()
    ''' Input Parameters:	<B></B> string ItemName               
    ''' Return Type:		<B></B> string
    ''' </remarks>
    Function FnRtnColValue(ByVal ItemName As String) As String

        Dim IndexCl As Integer

        FnRtnColValue = ""

        Try

            If Not IsNothing(ColnEntVar) Then
                For IndexCl = 0 To UBound(ColnEntVar)
                    If ColnEntVar(IndexCl).Item("NAME") = ItemName Then
                        FnRtnColValue = ColnEntVar(IndexCl).Item("INNERTEXT")
                        Exit Function
                    End If
                Next
            End If

        Catch
            Throw
        Finally
        End Try
    End Function

#End Region

#Region "Function for showing in the MAIN as well as MODAL page"

    'Function to check whether a value already exist in a given String.
    ''' <summary>
    ''' This function is used to check whether a Msg Type Exists or not in a given string 
    ''' </summary>
    ''' <param name="StrXML">xml string</param>
    ''' <param name="MsgType">message type</param>
    ''' <returns>
    ''' This function returns a True if matched otherwise return false  
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B>FnIsMsgTypeExist()
    ''' Input Parameters:	<B></B>string StrXML, string MsgType 
    ''' Return Type:		<B></B> boolean
    ''' </remarks>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Dim XMLDoc As XmlDocument
        Dim elemRoot As XmlNode
        Dim Count As Integer
        Try

            XMLDoc = New XmlDocument
            XMLDoc.XmlResolver = Nothing
            XMLDoc.LoadXml(StrXML)

            elemRoot = XMLDoc.SelectSingleNode("ERRMSG")

            Count = elemRoot.SelectNodes(MsgType).Count()

            If Count > 0 Then
                FnIsMsgTypeExist = True
            End If
        Catch
            Throw

        Finally
            elemRoot = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This function is used to action of the msg box to be displayed after the process is completed
    ''' </summary>
    ''' <param name="XDoc">xml doc</param>
    ''' <param name="StrBtnType">button type</param>
    ''' <param name="StrDefFocus">default focus</param>
    ''' <param name="StrDefEvent">defalt Event</param>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnMsgBoxSettings()
    ''' Input Parameters:	<B></B> xml Doc,StrBtnType,StrDefFocus,StrDefEvent               
    ''' Return Type:		<B></B> return nothing
    ''' </remarks>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)

        Dim Node As XmlElement

        Try
            Node = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = Node("BTNTYPE").InnerText
            StrDefFocus = Node("DEFFOCUS").InnerText
            StrDefEvent = Node("DEFEVENT").InnerText
            Node = Nothing
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' This function is shows the msg page after the process is completed
    ''' </summary>
    ''' <param name="Action">toolbar action</param>
    ''' <param name="AfterTbAction">whether it is shown after a toolbar action</param>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnShowMsgPage()
    ''' Input Parameters:	<B></B> Action, AfterTbAction               
    ''' Return Type:		<B></B> return nothing
    ''' </remarks>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)

        Dim StrShowErr As String
        Dim StrBtnType As String
        Dim StrDefFocus As String
        Dim StrDefEvent As String
        Dim StrMsgTitle As String
        Dim XMLDoc As XmlDocument
        Dim elemRoot As XmlNode
        Dim StrScrTyp As String
        Dim blnIsMsgTypeExist As Boolean
        Try

            XMLDoc = New XmlDocument
            XMLDoc.XmlResolver = Nothing
            XMLDoc.LoadXml(StrRtnErrMsg)

            elemRoot = XMLDoc.SelectSingleNode("ERRMSG")

            If elemRoot.SelectNodes("MSGBOXSET").Count() > 0 Then
                Call FnMsgBoxSettings(XMLDoc, StrBtnType, StrDefEvent, StrDefFocus)
            Else
                Select Case Action

                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "PB", "Z", "AP", "P" 'Delete, UnDo, Save, New, Modify, Reversal, History, GetDraft, GetUnAuthorized, Print Preview, Print, Add POI/BO, Print
                        StrBtnType = "ok"
                        StrDefEvent = "ok"
                        StrDefFocus = "ok"

                    Case "C", "A", "E" 'Confirm, Authorise, Enquiry
                        blnIsMsgTypeExist = FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions"))  'BR Exceptions is a new Message
                        If blnIsMsgTypeExist Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", objTdll.FNReadResource("P038", strlang, "MSG"))
                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If

                    Case "CN"
                        If blnHasChildPage Then
                            StrMsgTitle = objTdll.FNReadResource("P039", strlang, "MSG")

                            StrBtnType = "yesno"
                            StrDefEvent = "yes"
                            StrDefFocus = "yes"
                        Else
                            StrBtnType = "ok"
                            StrDefEvent = "ok"
                            StrDefFocus = "ok"
                        End If

                    Case Else
                        'Do Nothing

                End Select
            End If

            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                FnRetriveFromDs()

            Else
                StrShowErr = "<SCRIPT language='javascript'>FnDispMsg('" + HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) + "','','','" + StrBtnType + "', 'Alert',true,'" + StrDefEvent + "','" + StrDefFocus + "','" & HttpUtility.JavaScriptStringEncode(StrMsgTitle) & "');"

                If AfterTbAction And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) Then
                    If Me.ViewState("ScrType") <> Nothing Then
                        StrScrTyp = Me.ViewState("ScrType")
                    Else
                        If blnHasChildPage Then
                            StrScrTyp = "Y"
                        Else
                            StrScrTyp = "N"
                        End If
                    End If
                    HdnScrType.Value = Trim(StrScrTyp)
                    StrShowErr = StrShowErr + "FnAfterTBaction('" + Trim(StrScrTyp) + "');"
                Else
                    If FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) Then
                        ToolTxt.Value = Me.ViewState("PreTBAction")
                        If Me.ViewState("ScrType") <> Nothing Then
                            StrScrTyp = Me.ViewState("ScrType")
                        Else
                            If blnHasChildPage Then
                                StrScrTyp = "Y"
                            Else
                                StrScrTyp = "N"
                            End If
                        End If
                        HdnScrType.Value = Trim(StrScrTyp)
                        StrShowErr = StrShowErr + "objTB.Build('" + Trim(StrScrTyp) + "');objTB.fnChangeTBBtn('" + Trim(StrScrTyp) + "');"
                    End If
                End If

                StrShowErr = StrShowErr + "</SCRIPT>"

                RegisterStartupScript("ErrorMsg", StrShowErr)
                Me.ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        Finally

        End Try
    End Function

    ''' <summary>
    ''' This function is used to set the value of the object in the XmlDoc passed  
    ''' </summary>
    ''' <param name="XMLStr">xml string</param>
    ''' <param name="TagName">tag Name</param>
    ''' <param name="value">value</param>
    ''' <returns>
    ''' This function returns a string  
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnSetTagValue()
    ''' Input Parameters:	<B></B> XMLStr,TagName,value               
    ''' Return Type:		<B></B> String
    ''' </remarks>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim xmlDoc As XmlDocument
        Dim nodeList As XmlNodeList
        Dim Node As XmlElement

        Try
            xmlDoc = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(XMLStr)
            nodeList = xmlDoc.GetElementsByTagName(TagName)
            Node = CType(nodeList.Item(0), XmlElement)
            Node.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") & value
            Return xmlDoc.InnerXml
        Catch
            Throw
        Finally

        End Try

    End Function

    ''' <summary>
    ''' This function is used to get the value of the object in the XmlDoc passed  
    ''' </summary>
    ''' <param name="Str">xml string</param>
    ''' <param name="TagName">tag Name</param>
    ''' <returns>
    ''' This function returns a string  
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnGetTagValue()
    ''' Input Parameters:	<B></B> Str, TagName               
    ''' Return Type:		<B></B> String
    ''' </remarks>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim xmlDoc As XmlDocument
        Dim nodeList As XmlNodeList

        Try
            xmlDoc = New XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(Str)
            nodeList = xmlDoc.GetElementsByTagName(TagName)

            If nodeList.Count > 0 Then
                FnGetTagValue = nodeList(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        Finally
            xmlDoc = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This functiion is used to Return the specified value defined in Page Hidden variable
    ''' </summary>
    ''' <param name="Value">string value</param>
    ''' <param name="ForMenuOrScreenOrPathOrRights">position of the value (1 - Menu, 2 - Screen, 3 - Path, 4 - Rights)</param>
    ''' <returns>
    ''' This function return a String value          
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnRetPageHdnVal()
    ''' Input Parameters:	<B></B> Value, ForMenuOrScreenOrPathOrRights               
    ''' Return Type:		<B></B> String
    ''' </remarks>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Dim StrMsg() As String
        Try
            ReDim StrMsg(4)

            StrMsg = Split(Value, "|")
            If StrMsg.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = StrMsg(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
            End If
        Catch
            Throw
        Finally

        End Try
    End Function

    ''' <summary>
    ''' This functiion is used to Return the specified value from the Array after calling function
    ''' </summary>
    ''' <param name="ScrId">Screen Id</param>
    ''' <param name="KeyFields">Key fields</param>
    ''' <returns>
    ''' This function return a String array          
    ''' </returns>
    '''<remarks>
    ''' Name Of Function:	<B></B> FnGetUnAuthorizedId()
    ''' Input Parameters:	<B></B> ScrId,KeyFields              
    ''' </remarks>
    Private Function FnGetUnAuthorizedId(ByVal ScrId As String, ByVal KeyFields As String)
        Dim StrUnAthId(2) As String

        Try
            StrUnAthId = objUIFunctions.FnGetUnAuthorizedId(Session("UNQID"), ScrId, KeyFields)

            Return StrUnAthId

        Catch
            Throw
        Finally

            StrUnAthId = Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
