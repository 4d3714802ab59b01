Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml.Xsl
Imports System.Data
Imports System.Resources
Imports System.Web
Imports System.Web.Services

Imports System.Configuration

Imports TTSelector
Imports TTDataAccess
Imports OM_FAS
Imports DAL_FAS
Imports TTDateWeb.TTDateWebControl
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler


Namespace WELNONO
Partial Class UL_MiscTrans_Add_CPVSO
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs when the hidden error-message button posts back after the user answers a message
    ''' prompt. HdnErrMsgvalue holds that answer ("Y" or "N"). ViewState carries the last returned
    ''' messages, the pending toolbar action and the event flags between requests.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim Prevaction As String
            Dim blnProcOnAdd As Boolean
            Dim errmessagesArray() As String
            blnProcOnAdd = False
            ' Keep the user's answer before any branch, because the override branch below clears
            ' the hidden field.
            Prevaction = HdnErrMsgvalue.Value

            ' A "Y" answer to a business-rule exception turns on the override and replays the
            ' pending toolbar action. VB "And" evaluates both sides, so FnIsMsgTypeExist runs even
            ' when the answer is not "Y".
            If Prevaction = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clear the answer so a later postback of this button does not replay the
                ' override.
                HdnErrMsgvalue.Value = ""
            Else
                ' "True" here means the prompt came from an earlier postback that should now leave
                ' the screen through the up-menu link. That flag is reset below so Page_Load does
                ' not take the same path again.
                If ViewState("IsFromPostBack") = "True" Then
                    'Procedure to have Up Menu Linking
                    ProcBtnUp()
                    'Code to set the action to be performed in child page
                    If IsChildPage Then
                        ' A child page reads this session value to learn which button triggered
                        ' it.
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    'Assigns a value 'False' to the halder to Prevent entering into 'If' execution in Page_Load event
                    ViewState("IsFromPostBack") = "False"
                    ' Field 2 of the pipe-separated page value is the screen id, which prefixes
                    ' the session keys for this screen's cached entity collection and field
                    ' dataset. They are dropped because the user is leaving the screen.
                    Dim StrQpVals As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrQpVals & "EntColl") = Nothing
                    Session(StrQpVals & "Dsflds") = Nothing
                    Exit Sub 'Exits the procedure
                Else
                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        ' The flag may carry a control id after "#". For example, "True#txtAmt"
                        ' stores "True" and moves focus to txtAmt.
                        errmessagesArray = ViewState("IsFromEvent").Split("#")
                        ' String.Split returns at least one element, so in practice only case 1 or
                        ' case 2 applies. With three or more parts no case matches, so the whole
                        ' string stays stored and is not "True".
                        Select Case errmessagesArray.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = errmessagesArray(0)

                            Case 2
                                ViewState("IsFromEvent") = errmessagesArray(0)
                                SetFocus(errmessagesArray(1))
                        End Select
                    End If
                    ' When the prompt was raised from a control event, nothing is replayed. The
                    ' flag is only reset (see the Else branch).
                    If ViewState("IsFromEvent") <> "True" Then

                        'If Message type process pops up for confirmation of saving for not 
                        If ToolTxt.Value = "C" Then
                            ' On a "C" toolbar action with a "Process" confirmation, "N" marks the
                            ' add to be cancelled. Any other answer on a page with a child page
                            ' saves the current operation tag and falls back to Modify.
                            If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                                If Prevaction = "N" Then
                                    blnProcOnAdd = True
                                Else

                                    If blnHasChildPage Then
                                        'storing present tollbar state so that we can return to it even after child
                                        ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                        ViewState("PreTBAction") = "M" 'Modify (default)
                                    End If
                                End If
                            End If
                        End If

                        ' Restore the record from the dataset before deciding which toolbar state
                        ' to return to.
                        FnRetriveFromDs()
                        ' Cancelling sets the pending action to "Z", the same operation tag
                        ' procInitEntVar gives a fresh screen.
                        If blnProcOnAdd Then
                            ViewState("PreTBAction") = "Z"
                            ProcCancelAction()
                        ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If
                        'in case of add action new command has to enabled to enter the new data
                        'Hence the changed PreTBAction should be assigned here to the text box value since ut was changed in SP
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ' The operation tag and the toolbar text box must agree, because the
                        ' stored procedure may have changed the pending action.
                        ToolTxt.Value = ViewState("PreTBAction")
                        'Setting event value representing MOdifeid Status of a record
                        FnRecModifyStatus(True)
                        ' Runs only after ToolTxt and evOprtnTag hold the same pending action.
                        FnChangeToPreTBAction()
                    Else

                        ViewState("IsFromEvent") = "False"

                    End If
                End If

            End If
        Catch ex As Exception
            ' Errors are published, a message text in the current language is kept in session, and
            ' the request moves to the shared error page.
            ExceptionManager.Publish(ex)

            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs at the end of every request and releases the page-level fields. Each request must
    ''' rebuild them from session or ViewState.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            'To avoid the large amount of memory to be left in the Server, the following Varibles are made to nothing


            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing

            StrErrMsg = Nothing
            ' For a Boolean field, assigning Nothing sets it to False, so the override never
            ' carries into the next request.
            blnAllowOverride = Nothing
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
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing


        Catch ex As Exception
            ExceptionManager.Publish(ex)

            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the 24 entity variables (indexes 0 to 23) that describe the user, branch and screen
    ''' context. Each is a Collection holding the value under key "INNERTEXT" and the variable name
    ''' under key "NAME".
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim to 23 gives 24 slots, matching indexes 0 through 23 filled below.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ' Menu id, screen id and access rights come from fields 1, 2 and 4 of the
            ' pipe-separated page value, not from session.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' A new screen starts with operation tag "Z". The message handler above also returns
            ' to "Z" on cancel.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ' Record status and the other blank entries start empty and are filled later in the
            ' request.
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id serves as the per-user unique id.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' Rethrown so the calling event handler's catch publishes the error and redirects.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the parent menu entry and registers a startup script that calls FnLinkUp on the
    ''' client to navigate to it.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim ds As New DataSet
            Dim strrowScrname, strrowMnuType, lnk, strjavascript, strhdnvalue As String
            ' The first argument joins screen id, user id and the current time of day into a key
            ' for this call.
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' With no table or no row, no script is registered and the page stays where it is.
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow
                dr = ds.Tables(0).Rows(0)
                ' The hidden value is rewritten with the target's MId|ScrId|MenuPath|AccessRights
                ' so the same field readers can build the link. It is restored afterwards.
                strhdnvalue = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                strrowScrname = FnChkDBNull(dr("link"), "String").Trim
                strrowMnuType = FnChkDBNull(dr("MnuType"), "String").Trim
                ' Menu type "M" uses the link as is. Other types get the target's access rights,
                ' menu id, screen id and menu path as ACR, MID, SCR and MPT. For example, with MId
                ' 10 and ScrId S1, MID=10 and SCR=S1 are appended.
                If strrowMnuType = "M" Then
                    lnk = strrowScrname
                Else
                    lnk = strrowScrname & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If

                ' Restore the current screen's page value so later code in this request still sees
                ' this screen.
                HdnPageQryStrVal.Value = strhdnvalue
                dr = Nothing
                strjavascript = "<SCRIPT language='javascript'>FnLinkUp('" & lnk & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strjavascript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as ProcBtnUp, but for the top menu, with its own script key. It requires at least
    ''' one row whenever a table is returned, because it checks only the table count.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim ds As New DataSet
            Dim strrowScrname, strrowMnuType, lnk, strjavascript, strhdnvalue As String
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If ds.Tables.Count > 0 Then
                Dim dr As DataRow
                dr = ds.Tables(0).Rows(0)
                strhdnvalue = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                strrowScrname = FnChkDBNull(dr("link"), "String").Trim
                strrowMnuType = FnChkDBNull(dr("MnuType"), "String").Trim
                If strrowMnuType = "M" Then
                    lnk = strrowScrname
                Else
                    lnk = strrowScrname & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If

                HdnPageQryStrVal.Value = strhdnvalue
                dr = Nothing
                strjavascript = "<SCRIPT language='javascript'>FnLinkUp('" & lnk & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strjavascript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Caches the entity collection in session under the screen id plus "EntColl", so postbacks to
    ''' this screen reuse the same values.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrQpVals As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrQpVals & "EntColl") Is Nothing Then
                Session.Add(StrQpVals & "EntColl", ColnEntVar)
            Else
                Session(StrQpVals & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the cached entity collection. When none exists yet, for example on first entry or
    ''' after the up-menu path cleared it, a fresh set is built.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrQpVals As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrQpVals & "EntColl") Is Nothing Then
                ColnEntVar = Session(StrQpVals & "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Caches the field dataset under the screen id plus "Dsflds". The message handler clears this
    ''' key when navigating up.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrQpVals As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrQpVals & "Dsflds") Is Nothing Then
                Session.Add(StrQpVals & "Dsflds", dsFlds)
            Else
                Session(StrQpVals & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Unlike GetEntColFrmStorage, a missing entry leaves dsFlds unchanged instead of rebuilding
    ''' it.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrQpVals As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrQpVals & "Dsflds") Is Nothing Then dsFlds = Session(StrQpVals & "Dsflds")
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRefreshSessions()
        Try


            ' The browser language wins. The branch default language is used only when no browser
            ' language is in session.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date

            'Setting event value representing MOdifeid Status of a record
            FnRecModifyStatus(False)

            ' The screen type from the query string is compared with "V" in the message handler.
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Fills header controls from fields 1 to 3 of the page value (menu id, screen id, menu path)
    ''' and from session values for company, branch, product and user.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName") 'CMPNAME
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
