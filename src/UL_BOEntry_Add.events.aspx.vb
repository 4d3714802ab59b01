Imports System.Xml
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTErrorHandler

'---------------------------------------------------------------------------
'   The members of UL_BOEntry_Add that its pieces call but none holds: the page's event
'   handlers and its dataset methods, written after the sibling voucher screens' same members
'   for this screen's own controls and dataset.
'---------------------------------------------------------------------------
Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page

    ' The parts of HdnPageQryStrVal ("MID|SCR|MPT|ACR") as FnRetPageHdnVal numbers them.
    Private Enum enumQueryValues
        ''' <summary>
        ''' The values 1 to 4 follow the order in which FnInitScrSessions joins the parts, MID first
        ''' and ACR last.
        ''' </summary>
        AttrIntMId = 1
        AttrScr = 2
        AttrMpt = 3
        AttrAcr = 4
    End Enum

#Region "Page and control events"

    ''' <summary>
    ''' Runs on every request. It checks the sign-in and the menu rights, then restores this
    ''' screen's stored entity values. On a first load it builds the dataset, captions and combo,
    ''' and carries out any action a parent or child page left in session. On a postback it restores
    ''' captions and schema from ViewState. Every path that reaches the end stores the entity values
    ''' and the dataset again for the next request.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim arrMnuValid() As String
        Dim strLogin As String
        Dim xmlDoc As XmlDocument
        Dim strPrntAxn As String
        Dim objRtn As Object
        Try
            ' The client timer fires FnSessionEnded once the session timeout has passed, converted
            ' from minutes to milliseconds: a timeout of 20 gives 20 * 60 * 1000 = 1200000.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", strScript)

            ' With no signed-in user, the client goes to the login page and nothing else in the
            ' load runs.
            If Session("evUsrId") = "" Then
                strLogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strLogin)
                Exit Sub
            End If

            ' A first load reads CHILD and rebuilds HdnPageQryStrVal from the query string. A
            ' postback takes IsChildPage back from ViewState, because Page_Unload resets the field
            ' to False after each request.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(Me.ViewState("IsChildPage"))
            End If

            ' UNQID is the session id. It is passed as the unique id to the security check and the
            ' audit trail below.
            Session("UNQID") = Session.SessionID

            ' The screen id comes from part 2 of HdnPageQryStrVal, so on a first load
            ' FnInitScrSessions must already have filled that field. The date and time go in as
            ' the application date format, two spaces, then the time of day.
            arrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' On the first refusal, the message in arrMnuValid(1) is shown and IsFromPostBack is
            ' marked. A later request that is still refused calls ProcBtnUp instead of showing the
            ' message again.
            If arrMnuValid(0) <> "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    Exit Sub
                End If
                Me.ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMnuValid(1)
                FnShowMsgPage("PB", False)
                Exit Sub
            End If

            ' evScrType is used once. It is copied into ViewState and the hidden field, then
            ' blanked in session so that another screen does not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If

            ' Restores the entity values stored for this screen by AsgnEntColintoStorage at the
            ' end of an earlier request.
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' An operation tag beginning with V opens the dataset kept in session. Every other
                ' tag starts from a new empty dataset and fresh entity values.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ' On a first load the caption XML is built, resource texts are applied, and the
                ' result is handed to the OM together with the dataset schema. Both are kept in
                ' ViewState, so postbacks reuse them instead of building them again.
                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                ' The page-load audit entry records the menu id, part 1 of HdnPageQryStrVal.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' The head-type list is filled from the OM list TXNTYP. FnRetriveFromDs can only
                ' select a HeadType value that this list holds.
                FnFillcombo(CBOHeadType, "TXNTYP")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                ' BtnTriggered is left by the previous request: btnGetIt, BtnParent, or BtnUp from
                ' btnHdnErrMsg. Each is handled once and removed, so a refresh does not repeat it.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' This is the toolbar action that the parent stored for this screen id.
                        ' Page_PreRender removes it after the first load.
                        strPrntAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "PrntTlBarAXN")
                        ' With no stored action the load ends here. Exit Sub leaves the whole
                        ' procedure, so the storage calls at its end are skipped on this path.
                        If strPrntAxn = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", strPrntAxn, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The stored dataset is staged under Session("Dsflds") while the task, the
                        ' display and the toolbar action run. dsFlds is then taken back from that
                        ' key, the key is removed, and the result goes onto the controls again.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                ' Applies to a non-view first load only. A child page starts a new dataset and
                ' takes the parent's action through FnRetSessionVar. A top-level page shows Close
                ' and cancels when no action (Z or empty) is set.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    ' Any result other than "-1" from the page-init functions shows the message
                    ' page for the current operation letter and marks IsFromPostBack. btnHdnErrMsg
                    ' then leaves the screen when the user answers.
                    objRtn = FnPageInitFuncs()
                    If objRtn <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' Prefixes the dynamic toolbar value with the current action and "#P|Y:".
                    ' FnRecModifyStatus compares the part before '#' with ToolTxt. For example,
                    ' action A and an empty field give "A#P|Y:".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#P|Y:" & HdnDynTlBrChange.Value
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                ' A postback reuses the caption and schema kept on the first load, and reloads the
                ' stored entity values and dataset.
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Stores this request's state at the end, so the next request's GetEntColFrmStorage
            ' and GetDsfldsFrmSession find it.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' Any failure is published, turned into a message for the error page in the user's
            ' language, and sent to that page.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the event handlers. It clears the one-time parent keys, runs the task script if
    ''' none was registered yet, re-applies the stored enable/disable script, and always ends with
    ''' fnOnProcessEnd on the client.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript, strPageId As String
        Try
            strPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            If Not IsPostBack Then
                ' The parent's toolbar action and the CALLED key for this screen are used by
                ' Page_Load on a first load and removed here. A later visit to the screen
                ' therefore does not replay them.
                If Not Session(strPageId & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageId & "PrntTlBarAXN")
                If Not Session(strPageId & "CALLED") Is Nothing Then Session.Remove(strPageId & "CALLED")
            End If
            ' FnExecuteTask(True) runs only when nothing has been registered under the key
            ' ExecuteTask during this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            ' The task-group script kept in ViewState is registered on every request, so enabled
            ' and cleared fields stay that way across postbacks.
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
            strScript = "<script language=JavaScript>"
            strScript &= "fnOnProcessEnd();<"
            strScript &= "/script>"
            ' fnOnProcessEnd pairs with the fnOnProcessStart that btnHidden attaches to its click.
            RegisterStartupScript("OnProcessEnd", strScript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Drops the page's references at the end of each request. The next request rebuilds them, and
    ''' IsChildPage comes back from ViewState.
    ''' </summary>
    Private Sub Page_Unload(ByVal Sender As Object, ByVal E As EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = False
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing
            IsChildPage = False
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' ToolTxt holds the toolbar action letter. It is trimmed before the toolbar logic
            ' runs.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Server side of a control event routed through the hidden button. The OM's event functions
    ''' run first; on "-1" the controls are refreshed, session values sent back by the OM are
    ''' applied, and any script in evOMSplValue is registered.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Dim objRtn As Object
        Dim strScript As String
        Try
            btnHidden.Attributes.Add("onclick", "fnOnProcessStart();")
            objRtn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' On failure, IsFromEvent is set to "True#btnHidden". When the user answers the
            ' message, btnHdnErrMsg splits it on '#', keeps the screen as it is and puts focus
            ' back on btnHidden. The task script is re-applied so field states survive.
            If objRtn <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            If FnRtnColValue("evOMSplValue") <> "" Then
                strScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", strScript)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            ' A value of "1" in HdnErrMsgvalue cancels. Both the current and the previous toolbar
            ' letters become Z before returning to the previous action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            ' When an acronym is pending, it is put into txtGetIt and the client clicks btnGetIt,
            ' which runs FnGetIt on the next request. Otherwise the page goes up, and BtnTriggered
            ' tells the parent's next load to replay its own action.
            If Session("ACRONYM") <> Nothing Then
                txtGetIt.Value = Session("ACRONYM")
                Session("ACRONYM") = Nothing
                Dim strScript As String = "<script language=javascript>document.getElementById('btnGetIt').click();</script>"
                RegisterStartupScript("getAcronym", strScript)
            Else
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the user's answer to the message page. "Y" to a business-rule exception repeats the
    ''' last action with override. A message that followed a refusal or an init failure leaves the
    ''' screen. Otherwise the screen returns to its previous toolbar action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnRetVal As Boolean = False
            Dim strErrVal As String = HdnErrMsgvalue.Value
            ' Override is granted only when the returned messages include a BREXCEPTIONS entry.
            ' blnAllowOverride then goes to the OM in FnSetToDB and the fetch and delete calls.
            If strErrVal = "Y" And FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' IsFromPostBack was marked by the menu refusal or the page-init failure in
                ' Page_Load. The page goes up, and a child page flags BtnUp for its parent. This
                ' screen's stored values are cleared so that reopening it starts fresh.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Dim ScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
                    Session(ScrId & "EntColl") = Nothing
                    Session(ScrId & "Dsflds") = Nothing
                    Exit Sub
                End If
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' "True#btnHidden" splits into two parts: the flag becomes "True" and focus
                    ' goes to btnHidden. A value without '#' just becomes the flag.
                    Dim arrFromEvent() As String = ViewState("IsFromEvent").Split("#")
                    Select Case arrFromEvent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrFromEvent(0)
                        Case 2
                            ViewState("IsFromEvent") = arrFromEvent(0)
                            SetFocus(arrFromEvent(1))
                    End Select
                End If
                If ViewState("IsFromEvent") <> "True" Then
                    ' After a Process message on action C, the answer "N" cancels the entry. Any
                    ' other answer, on a screen with a child page, remembers the operation tag and
                    ' returns to modify (M).
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState.Item("StrRtnErrMsg"), UCase("Process")) Then
                            If strErrVal = "N" Then
                                blnRetVal = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    If blnRetVal Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                        FnToolbarActions(CStr(ViewState("PreTBAction")), True)
                    End If
                    ' The operation tag and the toolbar letter go back to PreTBAction. The dynamic
                    ' toolbar parked by FnRecModifyStatus is restored when its action matches
                    ' again.
                    FnChangeColValues("evOprtnTag", CStr(ViewState("PreTBAction")), False)
                    ToolTxt.Value = CStr(ViewState("PreTBAction"))
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' A message raised by a control event leaves the screen where it was; only the
                    ' flag is reset.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "FASTLink Procedures"

    ''' <summary>
    ''' Builds HdnPageQryStrVal as "MID|SCR|MPT|ACR". Each part comes from the query string when it
    ''' is present, else from the field's previous value. For example, MID=12 and SCR=X with no MPT
    ''' or ACR give "12|X|" followed by the old MPT and ACR parts.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim StrOldQryVal As String = HdnPageQryStrVal.Value
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrOldQryVal, enumQueryValues.AttrIntMId) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryVal, enumQueryValues.AttrScr) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryVal, enumQueryValues.AttrMpt) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrOldQryVal, enumQueryValues.AttrAcr)
            End If
            ' A non-empty ACR part is also copied into HdnStrTag.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr)
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns a DBNull into "" for String or 0 for the numeric types named. It then removes CR and
    ''' LF and trims, so the result comes back as a string: a null Double gives "0", and "ab"
    ''' followed by a line break gives "ab".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then strValue = ""
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then strValue = 0
            End Select
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function

    Private Function FnVerifyChildPage()
        Try
            ' A missing CHILD or "NO" marks a top-level page, and "YES" a child page; any other
            ' value leaves IsChildPage unchanged. The result is kept in ViewState for postbacks.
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

    ''' <summary>
    ''' Needs both the parent's stored action and the CALLED key words for this screen. It sets the
    ''' operation tag from the action and fills the key fields and toolbar from the key words.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            If Not Session(StrScrId & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrScrId & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrScrId & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrScrId & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Turns each TBLOMTASK row with a CTLID into one client call, FnTaskGroupsProp(id, enable,
    ''' visible, readonly, rowhide, clear), with the flags lowercased. For example, a row with CTLID
    ''' TXTQryTxt, ENABLE "True" and CLEARCTL "false" gives
    ''' FnTaskGroupsProp('TXTQryTxt','true','','','','false'). The empty row from FnInitDataset
    ''' gives no call.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim StrTskScripts As String
            Dim intCount, intDsRwCnt As Integer
            Dim Action, EnblCtrl, HideCtrl, RdOnlyCtrl, RwHdCtrl, ClrCtrl, FocusToCtrl As String
            Dim DSrow As DataRow
            intDsRwCnt = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            For intCount = 0 To intDsRwCnt
                DSrow = dsFlds.Tables("TBLOMTASK").Rows(intCount)
                Action = Trim(FnChkDBNull(DSrow.Item("CTLID"), "String"))
                EnblCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ENABLE"), "String")))
                HideCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("VISIBLE"), "String")))
                RdOnlyCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("READONLY"), "String")))
                RwHdCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("ROWHIDE"), "String")))
                ClrCtrl = LCase(Trim(FnChkDBNull(DSrow.Item("CLEARCTL"), "String")))
                FocusToCtrl = Trim(FnChkDBNull(DSrow.Item("FOCUSTOCTRL"), "String"))
                If Action <> "" Then
                    StrTskScripts = StrTskScripts & "FnTaskGroupsProp('" & _
                        Action & "','" & EnblCtrl & "','" & HideCtrl & "','" & _
                        RdOnlyCtrl & "','" & RwHdCtrl & "','" & ClrCtrl & "')" & vbNewLine
                    ' FOCUSTOCTRL is not part of the client call. It sets focus on the server and
                    ' is remembered in ViewState; when several rows name one, the last row's focus
                    ' is the one left.
                    If FocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = FocusToCtrl
                        SetFocus(FocusToCtrl)
                    End If
                End If
                DSrow = Nothing
            Next
            Return StrTskScripts
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTskScripts As String
            StrTskScripts = FnOMTaskGroupsProp(dsFlds)
            ' An empty script leaves ViewState("OMTaskGroup") as it was. Otherwise the script is
            ' stored, and ProcRegStartOMTask is told whether an OMTask script is already
            ' registered this request.
            If StrTskScripts <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, False)
                Else
                    ViewState("OMTaskGroup") = StrTskScripts
                    ProcRegStartOMTask(StrTskScripts, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the Table under DETAIL whose PageCtlName equals StrName and replaces its first
    ''' PageCtlCaption with ResValue. ResValue is returned when the caption was replaced, strCaptn
    ''' otherwise. In VB a string compares equal to Nothing when empty, so an empty ResValue changes
    ''' nothing.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, _
                                 ByVal strCaptn As String, _
                                 ByVal StrName As String, _
                                 ByVal ResValue As String) As String
        Try
            Dim nodPgeCtls As System.Xml.XmlNodeList
            Dim nodPgeCtl As System.Xml.XmlNode
            Dim Value As String
            Dim cvalue As Boolean = False
            'Multilingual Display Message
            If ResValue <> Nothing Then
                Value = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                nodPgeCtl = xmlDoc.SelectSingleNode(Value)
                If Not IsNothing(nodPgeCtl) Then
                    nodPgeCtls = nodPgeCtl.ParentNode.SelectNodes("PageCtlCaption")
                    If nodPgeCtls.Count > 0 Then
                        nodPgeCtls.Item(0).InnerText = ResValue
                        cvalue = True
                    End If
                End If
            End If
            If cvalue = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAssgnSessValFrmOM()
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            Dim parameters() As String
            ' evOMSessionValue is a list of "name|value" pairs separated by commas. For example,
            ' "evA|1,,evB" sets Session("evA") to "1", skips the empty piece, and skips "evB"
            ' because it has no value. A part after a second '|' is ignored, and a value cannot
            ' contain ',' or '|'.
            If FnRtnColValue("evOMSessionValue") <> "" Then
                whereArray = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intSessVarCount = whereArray.Length - 1
                For IntCount = 0 To intSessVarCount
                    If whereArray(IntCount) <> "" Then
                        ReDim parameters(2)
                        parameters = FnSplit(whereArray(IntCount), "|")
                        If parameters.Length > 1 AndAlso parameters(0) <> "" Then
                            Session(parameters(0)) = parameters(1)
                        End If
                    End If
                Next IntCount
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Parks and restores the dynamic toolbar string. With False, a value whose action part (before
    ''' '#') differs from ToolTxt moves to ViewState and the field is cleared. With True, the parked
    ''' value comes back when its action equals ToolTxt. For example, "A#P|Y:" is parked under
    ''' action M and restored under A.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrCompare() As String
            Dim HdnStrCompare() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    StrCompare = Split(HdnDynTlBrChange.Value, "#")
                    If StrCompare(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    HdnStrCompare = Split(ViewState("DynTlBar"), "#")
                    If HdnStrCompare(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stamps evDateTime and asks the OM for the list named by strPurpose, sending the entity
    ''' values and dataset as XML. The first item is "&lt;Select&gt;" with an empty value. With two
    ''' or more columns, column 0 is the text and column 1 the value; with one column it is both.
    ''' The earlier selection is restored when its value is still in the list.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim Ds As DataSet
            Dim strSelectedValue As String = ""
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Ds = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            Dim dsItemList As DataTable
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelectedValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If Ds.Tables.Count > 0 Then
                dsItemList = Ds.Tables(0)
                Dim nCount As Integer
                For nCount = 0 To dsItemList.Rows.Count - 1
                    If dsItemList.Columns.Count > 1 Then
                        ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(1)))
                    Else
                        ctrlName.Items.Add(New ListItem(dsItemList.Rows(nCount).Item(0), dsItemList.Rows(nCount).Item(0)))
                    End If
                Next
                dsItemList = Nothing
            End If
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(strSelectedValue, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The key words are split on StrSeperator. Parts 3 and 4, when present, fill the group id and
    ''' business date. Part 2 picks the toolbar action: C becomes M, empty becomes Z, anything else
    ''' is used as is. With fewer than three parts the action is Z. For example, parts (p0, p1, C,
    ''' 17, d) give group 17, date d and action M.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim intSessVarCount As Integer
            Dim IntCount As Integer
            Dim whereArray() As String
            whereArray = Split(KeyWords, StrSeperator)
            intSessVarCount = whereArray.Length - 1
            For IntCount = 3 To intSessVarCount
                Select Case IntCount
                    Case 3
                        TTNInsGrpID.Text = whereArray(3).ToString
                    Case 4
                        TTDBusnDt.Text = whereArray(4).ToString
                End Select
            Next
            If whereArray.Length > 2 Then
                Select Case whereArray(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = whereArray(2)
                End Select
                ' A primary key in session is put into the hidden field, the parent button is
                ' shown, and the action runs at once. The key is cleared whether or not it was
                ' present.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetSessionVar()
        Try
            ' A view-type screen always opens in V. Any other screen takes the action its parent
            ' left in ParentPgAction. The operation tag and dataset are then brought in line with
            ' it.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "FAS.OM CODE"

    ''' <summary>
    ''' Shared pattern of the OM calls. Controls are copied into the dataset, evDateTime is stamped,
    ''' and the entity values and dataset go to the OM as XML. Element 1 of the answer is read back
    ''' into ColnEntVar and dsFlds, with messages going to StrRtnErrMsg. Element 0 is returned as
    ''' the status, and the task script is registered.
    ''' </summary>
    Public Function FnSaveValues()
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fetches through FnFetchFrmDB. FnGetUnauthorised, FnGetHistoryValues and FnGetDraftValues
    ''' make the same call; they differ only in the entity values and dataset present when they are
    ''' called.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            strRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim strRes() As String
            ' Same flow, through FnDeleteFrmDB.
            strRes = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Dataset"

    ' The screen's dataset: TBLCONTROL (the grid of transactions), INT_tBOEntry (the entry),
    ' INT_tBOEntryDet (the grid's rows, filled by the OM), TBLCONTROLDEF and TBLOMTASK, one row each.
    Public Function FnInitDataset()
        ' Rows are added before columns, so the first row holds DBNull in every column until
        ' FnAssignToDataset fills it; FnChkDBNull covers that when it is read back.
        ' INT_tBOEntryDet gets no row. The DETAIL name becomes the root of the XML schema passed
        ' to the OM.
        Try
            Dim objdr As Data.DataRow
            Dim objdc As Data.DataColumnCollection
            dsFlds = New Data.DataSet
            dsFlds.DataSetName = "DETAIL"

            dsFlds.Tables.Add("TBLCONTROL")
            objdr = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLCONTROL").Columns
            With objdc
                .Add("Transactions_GrdXml", Type.GetType("System.String"))
                .Add("Transactions_TotXml", Type.GetType("System.String"))
                .Add("Transactions_DelRows", Type.GetType("System.String"))
                .Add("Transactions_GridRecCnt", Type.GetType("System.Int32"))
            End With

            dsFlds.Tables.Add("INT_tBOEntry")
            objdr = dsFlds.Tables("INT_tBOEntry").NewRow
            dsFlds.Tables("INT_tBOEntry").Rows.Add(objdr)
            objdc = dsFlds.Tables("INT_tBOEntry").Columns
            With objdc
                .Add("InsGrpID", Type.GetType("System.String"))
                .Add("BusnDt", Type.GetType("System.String"))
                .Add("HeadType", Type.GetType("System.String"))
                .Add("OppBrId", Type.GetType("System.String"))
                .Add("DOppBrId", Type.GetType("System.String"))
                .Add("OppAcctId", Type.GetType("System.String"))
                .Add("DOppAcctId", Type.GetType("System.String"))
                .Add("OppOprID", Type.GetType("System.String"))
                .Add("DOppOprID", Type.GetType("System.String"))
                .Add("OppPrdId", Type.GetType("System.String"))
                .Add("InstrNo", Type.GetType("System.String"))
                .Add("InstrDt", Type.GetType("System.String"))
                .Add("DrawnBr", Type.GetType("System.String"))
                .Add("DDrawnBr", Type.GetType("System.String"))
                .Add("Favouring", Type.GetType("System.String"))
                .Add("DDAmount", Type.GetType("System.Double"))
                .Add("CommAmount", Type.GetType("System.Double"))
                .Add("ServiceTax", Type.GetType("System.Double"))
                .Add("ChequeNo", Type.GetType("System.String"))
                .Add("ChequeDt", Type.GetType("System.String"))
                .Add("Narration", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("INT_tBOEntryDet")
            objdc = dsFlds.Tables("INT_tBOEntryDet").Columns
            With objdc
                .Add("HeadType", Type.GetType("System.String"))
                .Add("OppBrId", Type.GetType("System.String"))
                .Add("OppAcctId", Type.GetType("System.String"))
                .Add("OppOprID", Type.GetType("System.String"))
                .Add("DDAmount", Type.GetType("System.Double"))
                .Add("CommAmount", Type.GetType("System.Double"))
                .Add("ServiceTax", Type.GetType("System.Double"))
                .Add("Narration", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLCONTROLDEF").Columns
            With objdc
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            objdr = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            objdc = dsFlds.Tables("TBLOMTASK").Columns
            With objdc
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies the controls into the single row of each table, adding the row first when a table has
    ''' none. The narration is encoded here and decoded in FnRetriveFromDs. The TBLOMTASK row is
    ''' kept but cleared, so the task rules come from the OM's reply.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim objdr As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("Transactions_GrdXml") = GRDTransactions.GetGridXml
                .Item("Transactions_TotXml") = GRDTransactions.GetTotXml
                .Item("Transactions_DelRows") = GRDTransactions.GetDelRows
                .Item("Transactions_GridRecCnt") = GRDTransactions.GetRecCnt
            End With

            If dsFlds.Tables("INT_tBOEntry").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tBOEntry").NewRow
                dsFlds.Tables("INT_tBOEntry").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tBOEntry").Rows(0)
                .Item("InsGrpID") = TTNInsGrpID.Text
                .Item("BusnDt") = TTDBusnDt.Text
                ' SelectedItem always has a value here because FnFillcombo adds the "<Select>"
                ' item; an unchosen head type is stored as "".
                .Item("HeadType") = CBOHeadType.SelectedItem.Value
                .Item("OppBrId") = TXTOppBrId.Text
                .Item("DOppBrId") = DTXTOppBrId.Text
                .Item("OppAcctId") = TXTOppAcctId.Text
                .Item("DOppAcctId") = DTXTOppAcctId.Text
                .Item("OppOprID") = TXTOppOprID.Text
                .Item("DOppOprID") = DTXTOppOprID.Text
                .Item("OppPrdId") = LBLOppPrdId.Text
                .Item("InstrNo") = TXTInstrNo.Text
                .Item("InstrDt") = TTDInstrDt.Text
                .Item("DrawnBr") = TXTDrawnBr.Text
                .Item("DDrawnBr") = DTXTDrawnBr.Text
                .Item("Favouring") = TXTFavouring.Text
                .Item("DDAmount") = TTNDDAmount.NumericValue
                .Item("CommAmount") = TTNCommAmount.NumericValue
                .Item("ServiceTax") = TTNServiceTax.NumericValue
                .Item("ChequeNo") = TXTChequeNo.Text
                .Item("ChequeDt") = TXTChequeDt.Text
                .Item("Narration") = objEncoder.Encode(MULNarration.Text)
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The reverse of FnAssignToDataset. It fills the status bar from the entity values and the
    ''' controls from each table's first row, then registers the task script built from TBLOMTASK.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim objdr As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                GRDTransactions.GetGridXml = FnChkDBNull(.Item("Transactions_GrdXml"), "String")
                GRDTransactions.GetTotXml = FnChkDBNull(.Item("Transactions_TotXml"), "String")
                GRDTransactions.GetDelRows = FnChkDBNull(.Item("Transactions_DelRows"), "String")
                GRDTransactions.GetRecCnt = FnChkDBNull(.Item("Transactions_GridRecCnt"), "Int32")
            End With

            If dsFlds.Tables("INT_tBOEntry").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tBOEntry").NewRow
                dsFlds.Tables("INT_tBOEntry").Rows.Add(objdr)
            End If
            With dsFlds.Tables("INT_tBOEntry").Rows(0)
                TTNInsGrpID.Text = FnChkDBNull(.Item("InsGrpID"), "String")
                TTDBusnDt.Text = FnChkDBNull(.Item("BusnDt"), "String")
                CBOHeadType.ClearSelection()
                ' FindByValue must find the stored value. An empty HeadType matches the "<Select>"
                ' item, so FnFillcombo must have filled the list before this runs.
                CBOHeadType.Items.FindByValue(FnChkDBNull(.Item("HeadType"), "String")).Selected = True
                TXTOppBrId.Text = FnChkDBNull(.Item("OppBrId"), "String")
                DTXTOppBrId.Text = FnChkDBNull(.Item("DOppBrId"), "String")
                TXTOppAcctId.Text = FnChkDBNull(.Item("OppAcctId"), "String")
                DTXTOppAcctId.Text = FnChkDBNull(.Item("DOppAcctId"), "String")
                TXTOppOprID.Text = FnChkDBNull(.Item("OppOprID"), "String")
                DTXTOppOprID.Text = FnChkDBNull(.Item("DOppOprID"), "String")
                LBLOppPrdId.Text = FnChkDBNull(.Item("OppPrdId"), "String")
                TXTInstrNo.Text = FnChkDBNull(.Item("InstrNo"), "String")
                TTDInstrDt.Text = FnChkDBNull(.Item("InstrDt"), "String")
                TXTDrawnBr.Text = FnChkDBNull(.Item("DrawnBr"), "String")
                DTXTDrawnBr.Text = FnChkDBNull(.Item("DDrawnBr"), "String")
                TXTFavouring.Text = FnChkDBNull(.Item("Favouring"), "String")
                ' A null amount comes back from FnChkDBNull as "0", so the field shows 0 rather
                ' than staying empty.
                TTNDDAmount.Text = FnChkDBNull(.Item("DDAmount"), "Double")
                TTNCommAmount.Text = FnChkDBNull(.Item("CommAmount"), "Double")
                TTNServiceTax.Text = FnChkDBNull(.Item("ServiceTax"), "Double")
                TXTChequeNo.Text = FnChkDBNull(.Item("ChequeNo"), "String")
                TXTChequeDt.Text = FnChkDBNull(.Item("ChequeDt"), "String")
                MULNarration.Text = objEncoder.Decode(FnChkDBNull(.Item("Narration"), "String"))
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Resets the dataset without rebuilding it. Control values are blanked, entry strings become
    ''' "" and amounts 0, detail rows are removed, and the task rows are cleared. The single row of
    ''' each table is created first if it is missing.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim objdr As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("Transactions_GrdXml") = ""
                .Item("Transactions_TotXml") = ""
                .Item("Transactions_DelRows") = ""
                .Item("Transactions_GridRecCnt") = 0
            End With

            If dsFlds.Tables("INT_tBOEntry").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("INT_tBOEntry").NewRow()
                dsFlds.Tables("INT_tBOEntry").Rows.Add(objdr)
            End If
            For Each dc As DataColumn In dsFlds.Tables("INT_tBOEntry").Columns
                If dc.DataType Is GetType(String) Then dsFlds.Tables("INT_tBOEntry").Rows(0).Item(dc) = "" Else dsFlds.Tables("INT_tBOEntry").Rows(0).Item(dc) = 0
            Next
            dsFlds.Tables("INT_tBOEntryDet").Rows.Clear()

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objdr)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                objdr = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(objdr)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Control Manipulation Functions"

    Public Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    ' The entry fields; the business date and the opposite branch stay for the next entry.
    Public Function FnClearCtls()
        ' Clears the grid, the entry fields and the hidden fields. The group id is cleared
        ' separately by FnClearKeyCtls.
        Try
            GRDTransactions.ClearGrid()
            CBOHeadType.ClearSelection()
            TXTOppAcctId.Text = ""
            DTXTOppAcctId.Text = ""
            TXTOppOprID.Text = ""
            DTXTOppOprID.Text = ""
            LBLOppPrdId.Text = ""
            TXTInstrNo.Text = ""
            TTDInstrDt.Text = ""
            TXTDrawnBr.Text = ""
            DTXTDrawnBr.Text = ""
            TXTFavouring.Text = ""
            TTNDDAmount.Text = ""
            TTNCommAmount.Text = ""
            TTNServiceTax.Text = ""
            TXTChequeNo.Text = ""
            TXTChequeDt.Text = ""
            MULNarration.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnClearKeyCtls()
        Try
            TTNInsGrpID.Text = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstCtl()
        Try
            ' Focus is set only on an enabled head-type list, so a disabled screen keeps its
            ' current focus.
            If CBOHeadType.Enabled = True Then
                SetFocus("CBOHeadType")
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            If TTNInsGrpID.Enabled Then
                SetFocus("TTNInsGrpID")
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The add button is an HTML control, so it takes the opposite flag through Disabled.
    ''' Description text boxes and the product label are not switched.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            GRDTransactions.Enabled = Enabled
            btnAddToGRDTransactions.Disabled = Not Enabled
            CBOHeadType.Enabled = Enabled
            TXTOppBrId.Enabled = Enabled
            TXTOppAcctId.Enabled = Enabled
            TXTOppOprID.Enabled = Enabled
            TXTInstrNo.Enabled = Enabled
            TTDInstrDt.Enabled = Enabled
            TXTDrawnBr.Enabled = Enabled
            TXTFavouring.Enabled = Enabled
            TTNDDAmount.Enabled = Enabled
            TTNCommAmount.Enabled = Enabled
            TTNServiceTax.Enabled = Enabled
            TXTChequeNo.Enabled = Enabled
            TXTChequeDt.Enabled = Enabled
            MULNarration.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The group id and the business date form the key; FnShowNonKeyFlds switches them opposite to
    ''' the entry fields.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TTNInsGrpID.Enabled = Enabled
            TTDBusnDt.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The finder button is disabled, and its class is swapped between find and finddisabled.
    ''' Removing the class first leaves a single Class attribute.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTTNInsGrpID.Disabled = Not Enabled
            TTFTTNInsGrpID.Attributes.Remove("Class")
            If Enabled Then
                TTFTTNInsGrpID.Attributes.Add("Class", "find")
            Else
                TTFTTNInsGrpID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTOppBrId.Disabled = Not Enabled
            TTFTXTOppAcctId.Disabled = Not Enabled
            TTFTXTOppOprID.Disabled = Not Enabled
            TTFTXTDrawnBr.Disabled = Not Enabled
            TTFTXTOppBrId.Attributes.Remove("Class")
            TTFTXTOppAcctId.Attributes.Remove("Class")
            TTFTXTOppOprID.Attributes.Remove("Class")
            TTFTXTDrawnBr.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTOppBrId.Attributes.Add("Class", "find")
                TTFTXTOppAcctId.Attributes.Add("Class", "find")
                TTFTXTOppOprID.Attributes.Add("Class", "find")
                TTFTXTDrawnBr.Attributes.Add("Class", "find")
            Else
                TTFTXTOppBrId.Attributes.Add("Class", "finddisabled")
                TTFTXTOppAcctId.Attributes.Add("Class", "finddisabled")
                TTFTXTOppOprID.Attributes.Add("Class", "finddisabled")
                TTFTXTDrawnBr.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Switches the screen between key entry and detail entry. True enables the entry fields and
    ''' finders and disables the key fields; False does the reverse. A child page disables all
    ''' parent-frame controls either way. For example, True on a top-level page with IsSetFocus
    ''' enables the details and focuses CBOHeadType.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
