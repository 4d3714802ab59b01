Imports WELNONOFRW.FRW
Imports System.Data
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports CashMgmt
Namespace WELNONO
Partial Class UL_IBTMiscTran_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the hidden error-message button. HdnErrMsgvalue holds the user's answer ("Y" or "N")
    ''' to a message raised earlier. ViewState flags then pick one path: resume an exception
    ''' override, navigate up, finish a pending page event, or roll the toolbar back to its previous
    ''' action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Dim blnProcExit As Boolean
        Dim StrImgCaption As String
        Dim StrArray() As String

        Try
            blnProcExit = False
            StrImgCaption = HdnErrMsgvalue.Value

            ' The override path runs only when the answer is "Y" and the stored return message
            ' contains a BREXCEPTIONS entry. blnAllowOverride is set before the toolbar action is
            ' replayed, so it is already True while that action runs.
            If StrImgCaption = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                '----Do operations for an Exception Override Request

                blnAllowOverride = True

                'Trigger the operation
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                ' evOprtnTag is first put back to the saved previous action, and then the current
                ' toolbar code from ToolTxt is replayed with True as the second argument.
                FnToolbarActions(ToolTxt.Value.Trim(), True)

                ' Clearing the hidden answer stops the same "Y" from being read again on a later
                ' click.
                HdnErrMsgvalue.Value = ""

            Else
                ' When IsFromPostBack is "True", the answer leads straight to ProcBtnUp, which
                ' registers the client-side jump. The flag is reset, and this screen's cached
                ' entitlement collection and field dataset are dropped from session before the
                ' handler exits.
                If ViewState("IsFromPostBack") = "True" Then

                    ProcBtnUp()
                    ' Child pages also record in session which button caused the navigation.
                    If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                    ViewState("IsFromPostBack") = "False"
                    ' Position 2 of the page value is the screen id. It prefixes the session keys
                    ' written by AsgnEntColintoStorage and AsgnDsfldsintoSession, so only this
                    ' screen's cached entries are discarded.
                    Dim StrScrIdVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrScrIdVal & "EntColl") = Nothing
                    Session(StrScrIdVal & "Dsflds") = Nothing
                    'Exit Sub must be added as this portion should not execute further
                    Exit Sub


                ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                    ' Worked example: "False#txtAmt" splits into two parts, so IsFromEvent becomes
                    ' "False" and focus moves to txtAmt. A plain "True" gives one part and is kept
                    ' unchanged.
                    StrArray = ViewState("IsFromEvent").Split("#")

                    'In case if the page event was either for Msging or to check the availability for a value in journal,
                    'IsFromEvent vw state is assigned with 'False#LastFocussedControl' Value
                    'So as per the below select statement only in the case when IsFromEvent notcontains any Pure boolean value('False' or 'True')
                    'should we split the value 
                    Select Case StrArray.Length
                        Case 0 : ViewState("IsFromEvent") = "False"
                        Case 1 : ViewState("IsFromEvent") = StrArray(0)
                        Case 2 : ViewState("IsFromEvent") = StrArray(0) : SetFocus(StrArray(1))
                    End Select
                End If

                ' The rollback below runs only when no page event is pending. If one is pending,
                ' the Else branch just resets the flag to "False".
                If ViewState("IsFromEvent") <> "True" Then
                    ' For a cancel ("C") whose message contains a PROCESS entry, answer "N" marks
                    ' the handler to cancel out. Otherwise, a record with child records saves its
                    ' current operation tag in OprtnTagTemp and switches the previous action to
                    ' "M".
                    If ToolTxt.Value = "C" AndAlso FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then ' Cancel the record or not

                        If StrImgCaption = "N" Then
                            blnProcExit = True
                        ElseIf blnHasChildPage Then 'Whether record has child Records
                            ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag") 'Assign OprtnTag to OprtnTagTemp
                            ViewState("PreTBAction") = "M"
                        End If
                    End If

                    ' Runs on every path through this branch, before the cancel and view handling
                    ' below.
                    FnRetriveFromDs()

                    ' "Z" is also the starting value that procInitEntVar gives evOprtnTag. It is
                    ' restored after a cancel, or when a view-type screen (SCRTYP "V") finishes a
                    ' view action.
                    If blnProcExit Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"

                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)

                    End If

                    ' Whichever branch ran, evOprtnTag and ToolTxt are both set to PreTBAction.
                    ' This makes the toolbar and the entitlement collection agree before the
                    ' modified status is set and FnChangeToPreTBAction runs.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")

                    FnRecModifyStatus(True)

                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            ' An error is published, turned into a message in the current language, stored in
            ' session, and the user is sent to the shared error page. Response.Redirect ends the
            ' response, so nothing after it runs for this request.
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' A page instance lives for one request, so clearing these fields affects only this instance.
    ''' Anything needed on the next request must already be in ViewState or session.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing : objTdll = Nothing : objUIFunctions = Nothing
            StrSeperator = Nothing : strlang = Nothing : dsXML = Nothing : StrErrMsg = Nothing
            blnAllowOverride = Nothing : StrRtnErrMsg = Nothing : StrXmlCaption = Nothing : StrDetXmlSchema = Nothing

            dsFlds = Nothing
            objAudTrl = Nothing : objSecurity = Nothing : ObjWELNONO = Nothing : objXmlMsg = Nothing : ObjOmMgr = Nothing
            ColnEntVar = Nothing : objOMan = Nothing : IsChildPage = Nothing : blnHasChildPage = Nothing

            StrOpenPageName = Nothing : StrAddPageName = Nothing
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the entitlement array with indexes 0 to 23. Each slot is a Collection holding the
    ''' value under key "INNERTEXT" and the variable name under key "NAME". Values come from
    ''' session, from positions 1, 2 and 4 of the page value, or from fixed defaults.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection() : ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT") : ColnEntVar(0).Add("evUsrId", "NAME")
            ColnEntVar(1) = New Collection() : ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT") : ColnEntVar(1).Add("evJobRole", "NAME")
            ColnEntVar(2) = New Collection() : ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT") : ColnEntVar(2).Add("evLogDt", "NAME")
            ColnEntVar(3) = New Collection() : ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT") : ColnEntVar(3).Add("evLogTime", "NAME")
            ColnEntVar(4) = New Collection() : ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT") : ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection() : ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT") : ColnEntVar(5).Add("evScrId", "NAME")
            ' The operation tag starts at "Z", the same resting value the error handler restores.
            ColnEntVar(6) = New Collection() : ColnEntVar(6).Add("Z", "INNERTEXT") : ColnEntVar(6).Add("evOprtnTag", "NAME")
            ColnEntVar(7) = New Collection() : ColnEntVar(7).Add("", "INNERTEXT") : ColnEntVar(7).Add("evRecStatus", "NAME")
            ColnEntVar(8) = New Collection() : ColnEntVar(8).Add("", "INNERTEXT") : ColnEntVar(8).Add("evTaskName", "NAME")
            ColnEntVar(9) = New Collection() : ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT") : ColnEntVar(9).Add("evBrId", "NAME")
            ColnEntVar(10) = New Collection() : ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT") : ColnEntVar(10).Add("evBrName", "NAME")
            ColnEntVar(11) = New Collection() : ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT") : ColnEntVar(11).Add("evBusnsDt", "NAME")
            ColnEntVar(12) = New Collection() : ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT") : ColnEntVar(12).Add("evBrCyId", "NAME")
            ColnEntVar(13) = New Collection() : ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT") : ColnEntVar(13).Add("evBrDefLangId", "NAME")
            ColnEntVar(14) = New Collection() : ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT") : ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection() : ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT") : ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection() : ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT") : ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ' The session id becomes the unique id, so it stays the same for every screen in one
            ' user session.
            ColnEntVar(17) = New Collection() : ColnEntVar(17).Add(Session.SessionID(), "INNERTEXT") : ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection() : ColnEntVar(18).Add("", "INNERTEXT") : ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection() : ColnEntVar(19).Add("", "INNERTEXT") : ColnEntVar(19).Add("evOMSessionValue", "NAME")
            ColnEntVar(20) = New Collection() : ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT") : ColnEntVar(20).Add("evCmpName", "NAME")
            ColnEntVar(21) = New Collection() : ColnEntVar(21).Add("", "INNERTEXT") : ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            ColnEntVar(22) = New Collection() : ColnEntVar(22).Add("", "INNERTEXT") : ColnEntVar(22).Add("evModifiedBy", "NAME")
            ColnEntVar(23) = New Collection() : ColnEntVar(23).Add("", "INNERTEXT") : ColnEntVar(23).Add("evModifiedDate", "NAME")
        Catch
            ' Rethrows the original exception unchanged, leaving the error-page handling to the
            ' caller.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Moves one menu level up. It fetches the up-menu row, builds the target link from it, and
    ''' registers a startup script that passes the link to the client function FnLinkUp. The first
    ''' lookup argument joins the screen id, user id and current time of day.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim DsUpMenu As New DataSet()
        Dim StrMnuLink, StrLink, StrMnutype, StrMnuPath, StrHdnVal As String
        Try
            DsUpMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            Dim rowUp As DataRow
            If DsUpMenu.Tables.Count > 0 Then
                ' Only the first row of the first table is read.
                rowUp = DsUpMenu.Tables(0).Rows(0)
                ' The page value is temporarily replaced with the target's
                ' MId|ScrId|MenuPath|AccessRights, so FnRetPageHdnVal can read the target's fields
                ' by position. The saved value is put back once the link is built.
                StrHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(rowUp("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rowUp("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rowUp("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(rowUp("AccessRights"), "String").Trim

                StrLink = FnChkDBNull(rowUp("link"), "String").Trim
                StrMnutype = FnChkDBNull(rowUp("MnuType"), "String").Trim
                ' Menu type "M" uses the link as is. For other types, link "X.aspx" with page
                ' value "10|20|Path|RW" becomes "X.aspx?ACR=RW&MID=10&SCR=20&MPT=Path". This shows
                ' that positions 1 to 4 feed MID, SCR, MPT and ACR.
                If StrMnutype = "M" Then
                    StrMnuLink = StrLink
                Else
                    StrMnuLink = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = StrHdnVal
                rowUp = Nothing
                StrHdnVal = "<SCRIPT language='javascript'>FnLinkUp('" & StrMnuLink & "')</SCRIPT>"
                ' The startup script is keyed "UpMenu", so it is registered at most once per page
                ' render.
                RegisterStartupScript("UpMenu", StrHdnVal)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same steps as ProcBtnUp, but looks up the top menu through FnGetTopMenuDetl and
    ''' registers its script under the key "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim DsCloseMenu As New DataSet()
        Dim StrMnuLink, StrLink, StrMnutype, StrMnuPath, StrHdnVal As String
        Try
            DsCloseMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            Dim row As DataRow
            If DsCloseMenu.Tables.Count > 0 Then
                row = DsCloseMenu.Tables(0).Rows(0)
                StrHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(row("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(row("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(row("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(row("AccessRights"), "String").Trim

                StrLink = FnChkDBNull(row("link"), "String").Trim
                StrMnutype = FnChkDBNull(row("MnuType"), "String").Trim
                If StrMnutype = "M" Then
                    StrMnuLink = StrLink
                Else
                    StrMnuLink = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = StrHdnVal
                row = Nothing
                StrHdnVal = "<SCRIPT language='javascript'>FnLinkUp('" & StrMnuLink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrHdnVal)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores ColnEntVar in session under the screen id plus "EntColl". GetEntColFrmStorage reads
    ''' it back on later requests, and the Up path in the error handler removes it.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrScrIdVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(StrScrIdVal & "EntColl") Is Nothing) Then
                Session.Add(StrScrIdVal & "EntColl", ColnEntVar)
            Else
                Session(StrScrIdVal & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' If the cache entry is missing, procInitEntVar rebuilds the defaults. This happens on a
    ''' screen's first request or after the Up path clears the key. The cast expects the Collection
    ''' array stored by AsgnEntColintoStorage.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrScrIdVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(StrScrIdVal & "EntColl") IsNot Nothing) Then
                ColnEntVar = CType(Session(StrScrIdVal & "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same screen-id keying for the field dataset, with the suffix "Dsflds".
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrScrIdVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(StrScrIdVal & "Dsflds") Is Nothing) Then
                Session.Add(StrScrIdVal & "Dsflds", dsFlds)
            Else
                Session(StrScrIdVal & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the entitlement read, a missing dataset leaves dsFlds unchanged, and no fallback is
    ''' built.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrScrIdVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(StrScrIdVal & "Dsflds") IsNot Nothing) Then
                dsFlds = CType(Session(StrScrIdVal & "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' strlang prefers the browser language in session and falls back to the branch default
    ''' language. The error handlers pass it to GetErrMsg.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            ' StrScrType comes from the SCRTYP query value, which the error handler compares with
            ' "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies positions 1 to 3 of the page value, plus several session values, into header
    ''' controls. For example, the user panel shows "user1[TELLER]" for that user id and job role.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            '---- Assign Entitlement Variables into controls
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub
End Class
End Namespace
