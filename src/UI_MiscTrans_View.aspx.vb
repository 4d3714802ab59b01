Namespace WELNONO
Partial Public Class UL_MiscTrans_View
    Inherits System.Web.UI.Page

#Region "Declarations"

    Private dsFlds As DataSet

    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden
#End Region


#Region "Methods"

    ''' <summary>
    ''' procInitEntVar fills ColnEntVar with 24 Collections, indices 0 to 23. Each Collection holds
    ''' a value under the key "INNERTEXT" and its own name under the key "NAME". Values come from
    ''' Session, from positions 1, 2 and 4 of HdnPageQryStrVal, from Session.SessionID, or are the
    ''' constants "Z" or "". GetEntColFrmStorage calls it only when no stored collection exists for
    ''' the current screen.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim with an upper bound of 23 gives 24 slots, matching the last index used below.
            ' Adding another entry means raising this bound first, or the assignment throws
            ' IndexOutOfRangeException.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Microsoft.VisualBasic.Collection

            ' Each key can appear only once inside one Collection, so each slot gets exactly one
            ' "INNERTEXT" and one "NAME". Adding either key twice to the same slot raises an
            ' ArgumentException.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", , )
            ColnEntVar(0).Add("evUsrId", "NAME", , )
            ColnEntVar(1) = New Microsoft.VisualBasic.Collection

            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", , )
            ColnEntVar(1).Add("evJobRole", "NAME", , )
            ColnEntVar(2) = New Microsoft.VisualBasic.Collection

            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", , )
            ColnEntVar(2).Add("evLogDt", "NAME", , )
            ColnEntVar(3) = New Microsoft.VisualBasic.Collection

            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", , )
            ColnEntVar(3).Add("evLogTime", "NAME", , )
            ColnEntVar(4) = New Microsoft.VisualBasic.Collection

            ' Position 1 of HdnPageQryStrVal is the menu id and position 2 the screen id, the same
            ' order ProcBtnUp writes as MId|ScrId|MenuPath|AccessRights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )
            ColnEntVar(5) = New Microsoft.VisualBasic.Collection

            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )
            ColnEntVar(6) = New Microsoft.VisualBasic.Collection

            ' evOprtnTag starts as the constant "Z". The other entries without a session source
            ' start as empty strings.
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )
            ColnEntVar(7) = New Microsoft.VisualBasic.Collection

            ColnEntVar(7).Add("", "INNERTEXT", , )
            ColnEntVar(7).Add("evRecStatus", "NAME", , )
            ColnEntVar(8) = New Microsoft.VisualBasic.Collection

            ColnEntVar(8).Add("", "INNERTEXT", , )
            ColnEntVar(8).Add("evTaskName", "NAME", , )
            ColnEntVar(9) = New Microsoft.VisualBasic.Collection

            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", , )
            ColnEntVar(9).Add("evBrId", "NAME", , )
            ColnEntVar(10) = New Microsoft.VisualBasic.Collection

            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", , )
            ColnEntVar(10).Add("evBrName", "NAME", , )
            ColnEntVar(11) = New Microsoft.VisualBasic.Collection

            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", , )
            ColnEntVar(11).Add("evBusnsDt", "NAME", , )
            ColnEntVar(12) = New Microsoft.VisualBasic.Collection

            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", , )
            ColnEntVar(12).Add("evBrCyId", "NAME", , )
            ColnEntVar(13) = New Microsoft.VisualBasic.Collection

            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", , )
            ColnEntVar(13).Add("evBrDefLangId", "NAME", , )
            ColnEntVar(14) = New Microsoft.VisualBasic.Collection

            ' Position 4 of HdnPageQryStrVal is the access-rights part, the same part ProcBtnUp
            ' sends as ACR.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )
            ColnEntVar(15) = New Microsoft.VisualBasic.Collection

            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )
            ColnEntVar(16) = New Microsoft.VisualBasic.Collection

            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )
            ColnEntVar(17) = New Microsoft.VisualBasic.Collection

            ' The ASP.NET session id is unique per browser session, so evGenUniqueID differs
            ' between users but repeats across requests of one session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            ColnEntVar(17).Add("evGenUniqueID", "NAME", , )
            ColnEntVar(18) = New Microsoft.VisualBasic.Collection

            ColnEntVar(18).Add("", "INNERTEXT", , )
            ColnEntVar(18).Add("evOMSplValue", "NAME", , )
            ColnEntVar(19) = New Microsoft.VisualBasic.Collection

            ColnEntVar(19).Add("", "INNERTEXT", , )
            ColnEntVar(19).Add("evOMSessionValue", "NAME", , )
            ColnEntVar(20) = New Microsoft.VisualBasic.Collection

            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", , )
            ColnEntVar(20).Add("evCmpName", "NAME", , )

            ColnEntVar(21) = New Microsoft.VisualBasic.Collection

            ColnEntVar(21).Add("", "INNERTEXT", , )
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", , )
            ColnEntVar(22) = New Microsoft.VisualBasic.Collection

            ColnEntVar(22).Add("", "INNERTEXT", , )
            ColnEntVar(22).Add("evModifiedBy", "NAME", , )

            ColnEntVar(23) = New Microsoft.VisualBasic.Collection

            ColnEntVar(23).Add("", "INNERTEXT", , )
            ColnEntVar(23).Add("evModifiedDate", "NAME", , )


        Catch
            ' Like every method here, this rethrows with a bare Throw, which keeps the original
            ' stack trace and leaves the handling to the caller.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' ProcBtnUp asks ObjOmMgr.FnGetUpMenuDetl for the target menu row. It builds that row's URL
    ''' and registers a startup script that passes the URL to the client-side FnLinkUp. When the
    ''' call returns no table or no rows, nothing is registered and the page stays as it is.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsmenuinfo As DataSet
        Dim strlinktxt As String
        Dim strFinalUrl As String
        Dim strMnuType As String
        Dim strRetScript As String
        Dim strHoldPageQryStrVal As String

        Try
            dsmenuinfo = New DataSet
            ' The first argument joins screen id, evUsrId and the time of day. For example, "20",
            ' "U1" and 10:15:30.1234567 give "20U110:15:30.1234567", so it changes on every call.
            dsmenuinfo = ObjOmMgr.FnGetUpMenuDetl((FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Both checks are needed: a DataSet with no tables would fail on Tables(0), and an
            ' empty table would fail on Rows(0).
            If (dsmenuinfo.Tables.Count > 0) AndAlso (dsmenuinfo.Tables(0).Rows.Count > 0) Then
                With dsmenuinfo.Tables(0).Rows(0)

                    ' The current value is saved because HdnPageQryStrVal is overwritten just
                    ' below with the target row's parts. It must be put back before the page
                    ' renders, or this page would carry the target's menu and screen ids.
                    strHoldPageQryStrVal = HdnPageQryStrVal.Value
                    'Build the next or previous page call string with page qry string values
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim() + "|"
                    ' The value is rebuilt in the same pipe-separated order FnRetPageHdnVal reads,
                    ' so positions 1 to 4 below return the target row's MId, ScrId, MenuPath and
                    ' AccessRights.
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim() + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim() + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim()

                    strlinktxt = FnChkDBNull(.Item("link"), "String").Trim()
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim()

                    ' Only MnuType "M" uses the link unchanged. Any other value, including an
                    ' empty one from a null column, gets the query string appended.
                    If (strMnuType = "M") Then
                        'If Menu Type is Menu then no need to append the menu id, screen id etc
                        strFinalUrl = strlinktxt

                    Else
                        ' Example: link "Page.aspx", MId "10", ScrId "20", MenuPath "A>B" and
                        ' AccessRights "RW" give "Page.aspx?ACR=RW&MID=10&SCR=20&MPT=A>B".
                        strFinalUrl = strlinktxt & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    'Reset the page query string values back
                    HdnPageQryStrVal.Value = strHoldPageQryStrVal

                End With

                ' The URL is placed inside single quotes in the script text, so FnLinkUp receives
                ' it as a JavaScript string literal when the page loads in the browser.
                strRetScript = "<SCRIPT language='javascript'>" _
                                    & "FnLinkUp('" & strFinalUrl & "')" _
                                & "</SCRIPT>"

                ' RegisterStartupScript emits the block once per key for a request, so a second
                ' registration under "UpMenu" in the same request is ignored.
                RegisterStartupScript("UpMenu", strRetScript)

            End If
        Catch ex As Exception

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcBtnClose follows the same steps as ProcBtnUp. It takes its row from FnGetTopMenuDetl
    ''' instead and registers under its own key, and it still navigates through FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsmenuinfo As DataSet
        Dim strlinktxt As String
        Dim strFinalUrl As String
        Dim strMnuType As String
        Dim strRetScript As String
        Dim strHoldPageQryStrVal As String

        Try
            dsmenuinfo = New DataSet
            ' The first argument is built the same way as in ProcBtnUp: screen id, evUsrId and the
            ' current time of day joined together.
            dsmenuinfo = ObjOmMgr.FnGetTopMenuDetl((FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If (dsmenuinfo.Tables.Count > 0) AndAlso (dsmenuinfo.Tables(0).Rows.Count > 0) Then
                With dsmenuinfo.Tables(0).Rows(0)

                    ' The saved value is restored below, so after this method HdnPageQryStrVal
                    ' still describes the current screen.
                    strHoldPageQryStrVal = HdnPageQryStrVal.Value
                    'Build the next or previous page call string with page qry string values
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim() + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim() + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim() + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim()

                    strlinktxt = FnChkDBNull(.Item("link"), "String").Trim()
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim()

                    ' As in ProcBtnUp, only MnuType "M" skips the appended ACR, MID, SCR and MPT
                    ' parameters.
                    If (strMnuType = "M") Then
                        'If Menu Type is Menu then no need to append the menu id, screen id etc
                        strFinalUrl = strlinktxt

                    Else
                        strFinalUrl = strlinktxt & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    'Reset the page query string values back
                    HdnPageQryStrVal.Value = strHoldPageQryStrVal

                End With

                strRetScript = "<SCRIPT language='javascript'>" _
                                    & "FnLinkUp('" & strFinalUrl & "')" _
                                & "</SCRIPT>"

                ' The key differs from "UpMenu", so both scripts can be registered in one request
                ' without one suppressing the other.
                RegisterStartupScript("CloseMenu", strRetScript)

            End If
        Catch ex As Exception


            Throw
        End Try
    End Sub

    ''' <summary>
    ''' AsgnEntColintoStorage stores ColnEntVar in Session under the screen id plus "EntColl". For
    ''' example, screen "20" uses "20EntColl", so each screen in one session keeps its own
    ''' collection.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim strKey As String
        Try
            ' The key depends on position 2 of HdnPageQryStrVal, so the hidden value must already
            ' hold the current screen id. Otherwise the store and the later read use different
            ' keys.
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            If (Session(strKey + "EntColl") Is Nothing) Then
                Session.Add(strKey + "EntColl", ColnEntVar)
            Else
                Session(strKey + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' GetEntColFrmStorage reads this screen's stored collection into ColnEntVar, or builds a fresh
    ''' one with procInitEntVar. A fresh collection is not written back here; AsgnEntColintoStorage
    ''' does that.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim strKey As String
        Try
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If (Not Session(strKey + "EntColl") Is Nothing) Then
                ColnEntVar = Session(strKey + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' AsgnDsfldsintoSession stores dsFlds under the screen id plus "Dsflds". For example, screen
    ''' "20" uses "20Dsflds", alongside "20EntColl" for the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strKey As String
        Try
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            If (Session(strKey + "Dsflds") Is Nothing) Then
                Session.Add(strKey + "Dsflds", dsFlds)
            Else
                Session(strKey + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' GetDsfldsFrmSession leaves dsFlds unchanged when no entry exists for this screen. Code that
    ''' reads tables from it, such as ProcPrintAction, depends on an earlier store under the same
    ''' key.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim strKey As String
        Try
            strKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)


            If (Not Session(strKey + "Dsflds") Is Nothing) Then
                dsFlds = Session(strKey + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcRefreshSessions refreshes per-request values. It sets strlang, the business and current
    ''' dates, the record-modified status and StrScrType from the query string.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Dim strTmLangCol As String
        Dim strseslangcol As String

        Try
            'Set the Session Language Column Name to the Language Table 
            'Column Name value stored into the Page Session
            If (Not IsNothing(Session("evUsrBrwLang"))) Then
                ' evUsrBrwLang wins whenever it is present, even if empty; evBrDefLangId is used
                ' only when it is Nothing.
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            'This Values will the change based on the date and session is active
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now.Date has a zero time part, so the implicit string conversion shows only the
            ' date.
            sbDatePnl.InnerText = Now.Date

            'To reset the Record Modified status label
            FnRecModifyStatus(False)
            ' StrScrType is Nothing when the request has no SCRTYP query parameter.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcAsgnEntValues copies positions 1 to 3 of HdnPageQryStrVal and several session values
    ''' into the header controls. For example, evUsrId "U1" and evJobRole "R1" show as "U1[R1]" in
    ''' the user panel.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            'Set the Menu Id,Screen Id,Menu Path and Access Rights in page constant hidden field 
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' These two hidden fields hold the menu and screen ids separately from
            ' HdnPageQryStrVal, so each can be read on its own.
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            'Set the Bank Name, Branch Id, Branch Name
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            ' The bank and branch names are joined with "-", for example "Bank-Branch".
            LBLCmpName.Text = Session("evCmpName")
            'Set the Product Name 
            tdPrdDesc.InnerText = Session("evPrdDesc")

            'Set the current login User Id and Job Role into User Panel Section
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' ProcDraftAction treats any FnSaveValues result other than "-1" as an error and shows the
    ''' message from ToolTxt. On success it rebinds controls, updates the toolbar history, sets both
    ''' clear flags and shows message "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim iRet As Object

        Try
            iRet = FnSaveValues()

            ' iRet is an Object, so the comparison with "-1" is resolved at run time against the
            ' returned value.
            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' The current ToolTxt value is put in front of the old one. For example, "B" and
                ' an existing "A" give "B#A", so the newest entry comes first.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Both flags are kept in ViewState across the postback. The save-type actions set
                ' them True and the Get actions set them False.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcGetHistoryAction loads history through FnGetHistoryValues. On success it rebinds, shows
    ''' non-key fields with (False, True), enables buttons and asks for focus on "txtGetIt".
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim iRet As Object

        Try
            'Get the History Values 
            iRet = FnGetHistoryValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                'Shows the history data
                FnShowNonKeyFlds(False, True)
                'Enables the button
                FnEnableBtnCtls(True)
                ' Page.SetFocus takes the control id and moves focus in the browser when the page
                ' renders.
                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcGetDraftAction matches ProcGetHistoryAction except that it calls FnShowNonKeyFlds with
    ''' (True, True) and sets no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim iRet As Object

        Try
            'Get the Draft Values 
            iRet = FnGetDraftValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind Values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                'Shows the Draft values
                FnShowNonKeyFlds(True, True)
                'Enables the button
                FnEnableBtnCtls(True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcGetUnauthorised loads records through FnGetUnauthorised. On success it shows non-key
    ''' fields with (False, False), disables key and sub-key controls, enables buttons and focuses
    ''' "txtGetIt".
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim iRet As Object

        Try
            'Get the UnAuthorised Record Details
            iRet = FnGetUnauthorised()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                'Shows the unauthorised records
                FnShowNonKeyFlds(False, False)
                'Disables the keyflds and sub key fields
                FnEnableKeyCtls(False)
                ' Both key and sub-key controls are disabled here, while FnEnableBtnCtls below
                ' still enables the buttons.
                FnEnableSubKeyCtls(False)
                'Enables the button 
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcApprovalAction follows the ProcDraftAction steps, using the same FnSaveValues, but ends
    ''' with message code "AP" instead of "F".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Dim iRet As Object

        Try
            'Saves the Values for approval 
            iRet = FnSaveValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcRejectAction also saves through FnSaveValues, with the same success steps, and shows
    ''' message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Dim iRet As Object

        Try
            'Saves the Values for the reject function
            iRet = FnSaveValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("R", True)

            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcConfirmAction uses the same save-and-rebind steps and shows message code "CN" on
    ''' success.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Dim iRet As Object

        Try
            'To Confirming the approved Record
            iRet = FnSaveValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcExecuteAction calls FnExecuteValues and, unlike the save actions, skips rebinding, the
    ''' toolbar history and the ViewState flags. It only shows message "E" on success.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim iRet As Object

        Try
            'Execute the user defined function for the screen
            iRet = FnExecuteValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcPrintAction calls FnPrintValues and, on success, passes the "URL" column of the first
    ''' TBLCONTROLDEF row in dsFlds to ProcGenerateRpt. It then moves focus to the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Dim iRet As Object
        Dim drDef As DataRow
        Try
            'Prints the Reports
            iRet = FnPrintValues()
            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                ' dsFlds must hold a TBLCONTROLDEF table with at least one row. Otherwise this
                ' line throws and the exception is rethrown below.
                drDef = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drDef.Item("URL"))
                drDef = Nothing
                FnFocusToFirstCtl()
            End If


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ProcDeleteAction rebinds and updates the toolbar history after FnDeleteValues succeeds. It
    ''' leaves the ViewState clear flags as they were and shows message code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim iRet As Object

        Try
            'Delete function 
            iRet = FnDeleteValues()

            If (iRet <> "-1") Then
                'Error has occurred.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                'Bind the values with the controls
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                'Shows the success message
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
