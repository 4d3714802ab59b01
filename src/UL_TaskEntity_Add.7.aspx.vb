' Holds the shared helpers for the task-entity add page. A pipe-delimited hidden field carries
' menu id, screen id, menu path and access rights, which FnInitScrSessions builds and
' FnRetPageHdnVal reads back. FnGetIt uses the current screen id to look up a target screen,
' stores per-screen session keys and then redirects or opens a window. FnGetItAction later reads
' those keys for the current screen and pushes them into the ColnEntVar name/value array.
' FnShowMsgPage turns the ERRMSG XML in StrRtnErrMsg into a client-side message-box script. Every
' method rethrows any exception unchanged.
Imports System.Web.SessionState
Imports System.Xml
Imports System.Web.UI.WebControls
Imports System.Web
Imports WELNONO.ID_UNLNG_Add_CODES
Imports WELNONO.ID_UNLNG_Add_COMMON
Imports WELNONO.ID_UNLNG_Add_TRAN

Namespace WELNONO
Partial Public Class UL_TaskEntity_Add
    Inherits System.Web.UI.Page

#Region "Common Functions"
    ''' <summary>
    ''' Upper-cases the typed screen code and passes it, with the current screen id and the session
    ''' user and job role, to objUIFunctions.FnGetItCommon.
    ''' </summary>
    Private Function FnGetIt() 'method to access the screen id and screen name
        Try
            Dim StrGetIt As String
            Dim ColGetIt As Collection
            Dim HldPgeNam As String
            StrGetIt = Request.Form("txtGetIt").ToUpper
            ColGetIt = New Collection
            ColGetIt = objUIFunctions.FnGetItCommon(StrGetIt, FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), Session("evUsrId"), Session("evJobRole"))
            ' A Nothing result means there is nowhere to go, so focus returns to the text box and
            ' no session state is written.
            If IsNothing(ColGetIt) = True Then
                SetFocus("txtGetIt")
                Exit Function
            End If
            Session("BtnTriggered") = "btnGetIt"
            If ColGetIt("HasValues") = -1 Then  'Condition evaluated to handle the access functionality
                ' The current hidden value is kept so it can be put back after navigation is set
                ' up, because the page keeps running after the redirect.
                HldPgeNam = HdnPageQryStrVal.Value
                ' Uses the same menu|screen|path|rights order that FnRetPageHdnVal indexes from 1
                ' to 4.
                HdnPageQryStrVal.Value = ColGetIt("MnuId") + "|"
                HdnPageQryStrVal.Value += ColGetIt("ScreenId") + "|"
                HdnPageQryStrVal.Value += ColGetIt("MenuPath") + "|"
                HdnPageQryStrVal.Value += ColGetIt("AccessRights")
                ' The key built from the target screen id and "CALLED" holds acronym, type, mode
                ' and key fields joined by StrSeperator; FnGetItAction reads this key back when
                ' that screen is current.
                Session(ColGetIt("ScreenId") & "CALLED") = ColGetIt("ScrAcronym") + StrSeperator
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("ScrType") + StrSeperator
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("Mode") + StrSeperator
                Session(ColGetIt("ScreenId") & "CALLED") += ColGetIt("KeyFields")
                Session(ColGetIt("ScreenId") & "PrntTlBarAXN") = ColGetIt("Mode")
                ' With SplitLength above 1, EV and N screen types open in a new window through a
                ' startup script; every other case redirects in the same window.
                If ColGetIt("SplitLength") > 1 Then
                    If UCase(ColGetIt("ScrType")) = "EV" Then   'If the screen type is EV
                        Session("evScrType") = "EV"
                        RegisterStartupScript("OpenNewWindow", ColGetIt("PageType"))
                    ElseIf UCase(ColGetIt("ScrType")) = "N" Then
                        RegisterStartupScript("OpenNewWindow", ColGetIt("PageType"))
                    Else
                        ' Passing False to Redirect does not end the response, so the restore step
                        ' below still runs.
                        Response.Redirect(ColGetIt("PageType"), False)
                    End If
                Else
                    Response.Redirect(ColGetIt("PageType"), False)
                End If
                HdnPageQryStrVal.Value = HldPgeNam
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets INNERTEXT on every entry whose NAME matches, or appends to it when Append is True; with
    ''' no match the array is left unchanged. The old value is removed first because a Collection
    ''' key cannot be added twice.
    ''' </summary>
    Public Function FnChangeColValues(ByVal ItemName As String, ByVal ItemValue As String, Optional ByVal Append As Boolean = False) As Object
        Try
            Dim i As Integer
            Dim TmpVal As Object
            Dim ColIndex As Integer = UBound(ColnEntVar)
            For i = 0 To ColIndex
                If ColnEntVar(i)("NAME") = ItemName Then
                    TmpVal = ColnEntVar(i)("INNERTEXT")
                    ColnEntVar(i).Remove("INNERTEXT")
                    If Append = True Then
                        ColnEntVar(i).Add((TmpVal + ItemValue), "INNERTEXT")
                    Else
                        ColnEntVar(i).Add(ItemValue, "INNERTEXT")
                    End If
                End If
            Next i
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the INNERTEXT of the first entry whose NAME matches. It returns "" when ColnEntVar
    ''' is Nothing or no name matches.
    ''' </summary>
    Public Function FnRtnColValue(ByVal ItemName As String) As String
        Try
            Dim GetValue As String = ""
            Dim i, ColIndex As Integer
            If Not ColnEntVar Is Nothing Then
                ColIndex = UBound(ColnEntVar)
                For i = 0 To ColIndex
                    If ColnEntVar(i)("NAME") = ItemName Then
                        GetValue = ColnEntVar(i)("INNERTEXT")
                        Exit For
                    End If
                Next i
            End If
            Return GetValue
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Callers pass the message as it is and the type in upper case, as the OM writes the type nodes.
    ''' If the root is not ERRMSG, RootEle is Nothing and the next line throws. Returns False when
    ''' no node is found.
    ''' </summary>
    Private Function FnIsMsgTypeExist(ByVal StrXML As String, ByVal MsgType As String) As Boolean
        Try
            Dim xMlDoc As New XmlDocument
            Dim RootEle As XmlNode
            Dim nlist As Integer
            xMlDoc.XmlResolver = Nothing
            xMlDoc.LoadXml(StrXML)
            RootEle = xMlDoc.SelectSingleNode("ERRMSG")
            ' SelectNodes with a bare name counts only direct children of ERRMSG, so deeper nodes
            ' with that name are not found.
            nlist = RootEle.SelectNodes(MsgType).Count
            If nlist > 0 Then Return True
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies BTNTYPE, DEFFOCUS and DEFEVENT from ERRMSG/MSGBOXSET into the ByRef arguments. A
    ''' missing child element makes the InnerText access throw.
    ''' </summary>
    Private Function FnMsgBoxSettings(ByVal XDoc As XmlDocument, ByRef StrBtnType As String, ByRef StrDefFocus As String, ByRef StrDefEvent As String)
        Try
            Dim MsgBoxElement As XmlElement
            MsgBoxElement = XDoc.SelectSingleNode("ERRMSG")("MSGBOXSET")
            StrBtnType = MsgBoxElement("BTNTYPE").InnerText
            StrDefFocus = MsgBoxElement("DEFFOCUS").InnerText
            StrDefEvent = MsgBoxElement("DEFEVENT").InnerText
            MsgBoxElement = Nothing
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Explicit MSGBOXSET settings in the message take priority; without them the action code
    ''' chooses the buttons. Action codes not listed leave all three settings unset.
    ''' </summary>
    Private Function FnShowMsgPage(ByVal Action As String, Optional ByVal AfterTbAction As Boolean = False)
        Try
            Dim xMlDoc As New XmlDocument
            Dim RootEle As XmlNode
            Dim StrScript As String
            Dim StrBtnType, StrDefFocus, StrDefEvent As String
            xMlDoc.XmlResolver = Nothing
            xMlDoc.LoadXml(StrRtnErrMsg)
            RootEle = xMlDoc.SelectSingleNode("ERRMSG")
            If RootEle.SelectNodes("MSGBOXSET").Count > 0 Then
                Call FnMsgBoxSettings(xMlDoc, StrBtnType, StrDefFocus, StrDefEvent)
            Else
                Select Case Action
                    Case "F", "V", "D", "N", "M", "R", "H", "G", "U", "E", "PB", "Z"
                        StrBtnType = "ok"
                        StrDefFocus = "ok"
                        StrDefEvent = "ok"
                    Case "C", "A"
                        ' For C and A, a BREXCEPTIONS node turns the message into a yes/no
                        ' question with focus on yes and no as the default event.
                        If FnIsMsgTypeExist(StrRtnErrMsg, UCase("BRExceptions")) = True Then
                            StrRtnErrMsg = FnSetTagValue(StrRtnErrMsg, "MSGVALUE", " Do You Want to Continue? ")
                            StrBtnType = "yesno"
                            StrDefFocus = "yes"
                            StrDefEvent = "no"
                        Else
                            StrBtnType = "ok"
                            StrDefFocus = "ok"
                            StrDefEvent = "ok"
                        End If
                End Select
            End If
            ' VB's And evaluates both sides, so the message text is parsed for every action. Only
            ' an E action with an empty MSGVALUE skips the dialog and calls FnRetriveFromDs.
            If Action = "E" And FnGetTagValue(StrRtnErrMsg, "MSGVALUE") = "" Then
                Call FnRetriveFromDs()
            Else
                ' Each embedded value is JavaScript-encoded because it sits inside a single-quoted
                ' script literal.
                StrScript = "<SCRIPT language='javascript'>" & _
                "FnDispMsg('" & HttpUtility.JavaScriptStringEncode(StrRtnErrMsg) & "','','','" & HttpUtility.JavaScriptStringEncode(StrBtnType) & "', 'Alert',true,'" & HttpUtility.JavaScriptStringEncode(StrDefFocus) & "','" & HttpUtility.JavaScriptStringEncode(StrDefEvent) & "');"
                ' The screen type is taken from ViewState when set, otherwise Y when
                ' blnHasChildPage is True, otherwise N. The same order is used in the Validations
                ' branch.
                If AfterTbAction = True And FnIsMsgTypeExist(StrRtnErrMsg, UCase("Process")) = True Then
                    Dim ScrType As String
                    If ViewState("ScrType") <> Nothing Then
                        ScrType = ViewState("ScrType")
                    ElseIf blnHasChildPage = True Then
                        ScrType = "Y"
                    Else
                        ScrType = "N"
                    End If
                    HdnScrType.Value = Trim(ScrType)
                    StrScript += "FnAfterTBaction('" & HttpUtility.JavaScriptStringEncode(Trim(ScrType)) & "');"
                ElseIf FnIsMsgTypeExist(StrRtnErrMsg, UCase("Validations")) = True Then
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
                    StrScript += "objTB.Build('" & HttpUtility.JavaScriptStringEncode(Trim(ScrType)) & "');"
                    StrScript += "objTB.fnChangeTBBtn('" & HttpUtility.JavaScriptStringEncode(Trim(ScrType)) & "');"
                End If
                StrScript = StrScript & "</SCRIPT>"
                RegisterStartupScript("ErrorMsg", StrScript)
                ' The final message, including any appended question, is kept in ViewState for
                ' later postbacks.
                ViewState("StrRtnErrMsg") = StrRtnErrMsg
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Sets the first element named TagName to the current MSGVALUE text plus value and returns the
    ''' serialised document. Because InnerXml is assigned, value is parsed as markup, and the call
    ''' throws if no such element exists.
    ''' </summary>
    Private Function FnSetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Try
            Dim XDoc As New XmlDocument
            Dim element As XmlElement
            Dim datanode As XmlNodeList
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(XMLStr)
            element = XDoc.GetElementsByTagName(TagName).Item(0)
            element.InnerXml = FnGetTagValue(XMLStr, "MSGVALUE") + value
            FnSetTagValue = XDoc.InnerXml
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the inner XML of the first element with that name at any depth, or "" when there is
    ''' none. Malformed XML throws.
    ''' </summary>
    Private Function FnGetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Try
            Dim XDoc As New XmlDocument
            Dim datanode As XmlNodeList
            XDoc.XmlResolver = Nothing
            XDoc.LoadXml(Str)
            datanode = XDoc.GetElementsByTagName(TagName)
            If datanode.Count > 0 Then
                FnGetTagValue = datanode.Item(0).InnerXml
            Else
                FnGetTagValue = ""
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Takes a 1-based field index, so "M1|S2|P|R" with 2 gives "S2" and with 5 gives "". An empty
    ''' value splits into one empty field, so index 1 returns "".
    ''' </summary>
    Private Function FnRetPageHdnVal(ByVal Value As String, ByVal ForMenuOrScreenOrPathOrRights As Integer) As String
        Try
            Dim TempStr(4) As String
            TempStr = Split(Value, "|")
            If TempStr.Length >= ForMenuOrScreenOrPathOrRights Then
                FnRetPageHdnVal = TempStr(ForMenuOrScreenOrPathOrRights - 1)
            Else
                FnRetPageHdnVal = ""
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
    ''' <summary>
    ''' Takes each of the four parts from the MID, SCR, MPT and ACR query values when they are
    ''' non-empty. Otherwise it keeps the part from the previous hidden value, so postbacks without
    ''' a query string keep their context.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim HdnPgeNam As String = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") + "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(HdnPgeNam, 1) + "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(HdnPgeNam, 2) + "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") + "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(HdnPgeNam, 3) + "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(HdnPgeNam, 4)
            End If
            ' HdnStrTag is updated only when the rights part is non-empty; otherwise it keeps its
            ' earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Is late-bound, so any object with a Checked property works. It returns "Y" when checked and
    ''' "N" otherwise.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                FnRtnBlnValue = "Y"
            Else
                FnRtnBlnValue = "N"
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only an exact "Y" checks the control; "y", "" and any other value clear it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Replaces DBNull with "" for String and with 0 for the listed numeric types, matching type
    ''' names without regard to case. It then strips all line breaks and trims, so " A" &amp; vbCrLf
    ''' &amp; "B " becomes "AB".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType) As Object
        Try
            Dim strVal As String
            strVal = UCase(Trim(StrType))
            If (strVal = UCase("String")) Then
                If IsDBNull(strValue) Then
                    strValue = ""
                End If
            ElseIf (strVal = UCase("Int16")) OrElse (strVal = UCase("Int32")) OrElse (strVal = UCase("Int64")) OrElse (strVal = UCase("Double")) Then
                If IsDBNull(strValue) Then
                    strValue = 0
                End If
            End If
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' An absent CHILD value or "NO" gives False and "YES" gives True. Any other value leaves
    ''' IsChildPage as it was, but it is still saved to ViewState.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Method for Action btnGetIt_ServerClick"
    ''' <summary>
    ''' Works only when both the PrntTlBarAXN and CALLED session keys exist for the screen id in the
    ''' hidden field. It then copies the mode into evOprtnTag and passes the CALLED string to
    ''' ProcRetKeyFldValFrmSes.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim HdnPgeNam As String
            HdnPgeNam = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(HdnPgeNam & "PrntTlBarAXN") Is Nothing Then
                If Not Session(HdnPgeNam & "CALLED") Is Nothing Then
                    Call FnChangeColValues("evOprtnTag", Session(HdnPgeNam & "PrntTlBarAXN"), False)
                    Call ProcRetKeyFldValFrmSes(Session(HdnPgeNam & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

End Class
End Namespace
