#Region "Namespaces"
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.Mail
Imports TTUtility
Imports System.Web.Caching
Imports System.Web.SessionState
Imports System.Math
#End Region

Namespace WELNONO
Partial Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

#Region "Global Data Types"
#End Region
#Region "Page Controls"
#End Region
#Region "Initialise Entity Var"
    ''' <summary>
    ''' Builds the entity variable set as 24 two-item collections, indices 0 to 23. Each collection
    ''' holds a value under the key "INNERTEXT" and the variable's name under "NAME". Values come
    ''' from session items, from pipe-separated positions of HdnPageQryStrVal via FnRetPageHdnVal,
    ''' from the session id, or from fixed literals.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' The bound of 23 gives 24 slots, so adding another entity variable means raising this
            ' bound and filling the new index.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session.Item("evUsrId"), "INNERTEXT", , )
            ColnEntVar(0).Add("evUsrId", "NAME", , )
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session.Item("evJobRole"), "INNERTEXT", , )
            ColnEntVar(1).Add("evJobRole", "NAME", , )
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session.Item("evLogDt"), "INNERTEXT", , )
            ColnEntVar(2).Add("evLogDt", "NAME", , )
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session.Item("evLogTime"), "INNERTEXT", , )
            ColnEntVar(3).Add("evLogTime", "NAME", , )
            ColnEntVar(4) = New Collection
            ' Positions follow the MId|ScrId|MenuPath|AccessRights layout built in ProcBtnUp:
            ' position 1 is the menu id, 2 the screen id and 4 the access rights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", , )
            ColnEntVar(7).Add("evRecStatus", "NAME", , )
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", , )
            ColnEntVar(8).Add("evTaskName", "NAME", , )
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session.Item("evBrId"), "INNERTEXT", , )
            ColnEntVar(9).Add("evBrId", "NAME", , )
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session.Item("evBrName"), "INNERTEXT", , )
            ColnEntVar(10).Add("evBrName", "NAME", , )
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session.Item("evBusnsDt"), "INNERTEXT", , )
            ColnEntVar(11).Add("evBusnsDt", "NAME", , )
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session.Item("evBrCyId"), "INNERTEXT", , )
            ColnEntVar(12).Add("evBrCyId", "NAME", , )
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session.Item("evBrDefLangId"), "INNERTEXT", , )
            ColnEntVar(13).Add("evBrDefLangId", "NAME", , )
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session.Item("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session.Item("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )
            ColnEntVar(17) = New Collection
            ' The session id is used as the unique id, so every request in the same session gets
            ' the same value here.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            ColnEntVar(17).Add("evGenUniqueID", "NAME", , )
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", , )
            ColnEntVar(18).Add("evOMSplValue", "NAME", , )
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", , )
            ColnEntVar(19).Add("evOMSessionValue", "NAME", , )
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session.Item("evCmpName"), "INNERTEXT", , )
            ColnEntVar(20).Add("evCmpName", "NAME", , )
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", , )
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", , )
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", , )
            ColnEntVar(22).Add("evModifiedBy", "NAME", , )
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", , )
            ColnEntVar(23).Add("evModifiedDate", "NAME", , )
        Catch
            ' A bare Throw rethrows the caught exception unchanged, so callers see the original
            ' error and stack; every handler in this class follows the same pattern.
            Throw
        End Try
    End Sub
#End Region
#Region "Menu Navigation"
    ''' <summary>
    ''' Looks up the parent menu entry for the current screen and queues client script to navigate
    ''' there. The first argument joins the screen id, user id and current time of day, so it
    ''' differs on each call.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsScrNav As New DataSet
            dsScrNav = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + System.DateTime.Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            ' When no table or no row comes back, no script is registered and the page stays where
            ' it is.
            If (dsScrNav.Tables.Count > 0) AndAlso dsScrNav.Tables(0).Rows.Count > 0 Then
                Dim drScrNav As DataRow = dsScrNav.Tables(0).Rows(0)
                Dim StrQryVal, StrLnkFullPath As String
                Dim StrMnuType As String
                Dim sPath As String
                ' The hidden value is saved, then overwritten with the returned row's fields in
                ' the same pipe layout so FnRetPageHdnVal can read positions 1 to 4 from it. It is
                ' restored afterwards; without the restore, the posted page would carry the target
                ' menu's ids instead of its own.
                StrQryVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drScrNav("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("AccessRights"), "String").Trim
                StrLnkFullPath = FnChkDBNull(drScrNav("link"), "String").Trim
                StrMnuType = FnChkDBNull(drScrNav("MnuType"), "String").Trim
                ' A menu-type row ("M") uses its link as it is. Any other type gets the target's
                ' ids appended, for example link "X.aspx", rights "A", menu "10", screen "S1",
                ' path "P" gives "X.aspx?ACR=A&MID=10&SCR=S1&MPT=P".
                If StrMnuType = "M" Then
                    sPath = StrLnkFullPath
                Else
                    sPath = StrLnkFullPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = StrQryVal
                drScrNav = Nothing
                Dim StrScript As String
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + sPath + "')</SCRIPT>"
                ' The script runs the client function FnLinkUp with the built path once the page
                ' loads, and the key "UpMenu" keeps it to one registration per request.
                Me.RegisterStartupScript("UpMenu", StrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as ProcBtnUp, but takes the row from FnGetTopMenuDetl and registers
    ''' under "CloseMenu". It still calls the same client function, FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsScrNav As New DataSet
            dsScrNav = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + System.DateTime.Now.TimeOfDay.ToString(), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If (dsScrNav.Tables.Count > 0) AndAlso dsScrNav.Tables(0).Rows.Count > 0 Then
                Dim drScrNav As DataRow = dsScrNav.Tables(0).Rows(0)
                Dim StrQryVal, StrLnkFullPath As String
                Dim StrMnuType As String
                Dim sPath As String
                StrQryVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drScrNav("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drScrNav("AccessRights"), "String").Trim
                StrLnkFullPath = FnChkDBNull(drScrNav("link"), "String").Trim
                StrMnuType = FnChkDBNull(drScrNav("MnuType"), "String").Trim
                If StrMnuType = "M" Then
                    sPath = StrLnkFullPath
                Else
                    sPath = StrLnkFullPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = StrQryVal
                drScrNav = Nothing
                Dim StrScript As String
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + sPath + "')</SCRIPT>"
                Me.RegisterStartupScript("CloseMenu", StrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region
#Region "Storage Handling"
    ''' <summary>
    ''' Stores the entity collection in the session under the screen id plus "EntColl". Each screen
    ''' therefore has its own slot, and two pages showing the same screen id in one session share
    ''' that slot.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrVar As String
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrVar + "EntColl") Is Nothing Then
                Session.Add(StrVar + "EntColl", ColnEntVar)
            Else
                Session.Item(StrVar + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When nothing is stored, the collection is rebuilt from scratch. The rebuilt collection is
    ''' not written back, so AsgnEntColintoStorage must still run to keep it across requests.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrVar As String
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrVar + "EntColl") IsNot Nothing Then
                ColnEntVar = Session.Item(StrVar + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Keeps dsFlds in the session under the screen id plus "Dsflds", using the same per-screen
    ''' keying as the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrVar As String
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrVar + "Dsflds") Is Nothing Then
                Session.Add(StrVar + "Dsflds", dsFlds)
            Else
                Session.Item(StrVar + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When no dataset is stored, dsFlds is left as it was, with no fallback. Code that reads
    ''' dsFlds afterwards, such as ProcPrintAction, depends on it having been set.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrVar As String
            StrVar = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrVar + "Dsflds") IsNot Nothing Then
                dsFlds = Session.Item(StrVar + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Refresh Session Var"
    ''' <summary>
    ''' The browser language is preferred, and the branch default language is used only when the
    ''' session has no browser language.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session.Item("evUsrBrwLang")) Then
                strlang = Session.Item("evUsrBrwLang")
            Else
                strlang = Session.Item("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session.Item("evBusnsDt")
            ' Shows the server's current date, while tdBusDt above shows the session's business
            ' date; the two can differ.
            sbDatePnl.InnerText = Date.Now.Date
            FnRecModifyStatus(False)
            ' Gives Nothing when the SCRTYP query parameter is absent.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Assign Page Entity Values"
    ''' <summary>
    ''' Fills the header from hidden-value positions 1 to 3 and from session items. The &amp;
    ''' operator treats a missing session item as an empty string, so user "U1" with role "R" shows
    ''' as "U1[R]", and a missing role shows as "U1[]".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session.Item("evBnkName") & "-" & Session.Item("evBrName")
            LBLCmpName.Text = Session.Item("evCmpName")
            tdPrdDesc.InnerText = Session.Item("evPrdDesc")
            sbUsrPnl.InnerText = Session.Item("evUsrId") & "[" & Session.Item("evJobRole") & "]"
        Catch
            Throw
        End Try

    End Sub
#End Region
#Region "Process Draft Action"
    ''' <summary>
    ''' The result is compared with "-1" through late binding, because StrVal is an Object. Only
    ''' "-1" takes the branch that reloads fields from the dataset, flags fields for clearing and
    ''' shows message code "F" with True. Any other result is passed over with the ToolTxt text and
    ''' False.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim StrVal As Object
            StrVal = FnSaveValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The ToolTxt value is put in front of the earlier toolbar value with "#" between
                ' them, so "A" onto "B" gives "A#B". The value grows with each action that takes
                ' this branch.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both flags are set to True so key and non-key fields are marked for clearing.
                ' The Get actions below set them to False so the loaded record stays on screen.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Get History Action"
    ''' <summary>
    ''' Follows the same result check as the draft action. After a reload it shows non-key fields
    ''' with (False, True), enables the button controls and moves focus to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim StrVal As Object
            StrVal = FnGetHistoryValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Get Draft Action"
    ''' <summary>
    ''' Differs from the history action only in passing True as the first argument to
    ''' FnShowNonKeyFlds and in not moving focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim StrVal As Object
            StrVal = FnGetDraftValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Get Unauthorised Records Action"
    ''' <summary>
    ''' Also disables the key and sub-key controls, so the key of a loaded unauthorised record
    ''' cannot be edited while its buttons stay enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim StrVal As Object
            StrVal = FnGetUnauthorised()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Approval Action"
    ''' <summary>
    ''' Uses the same FnSaveValues call as the draft action and differs only in message code "AP".
    ''' FnSaveValues receives no argument saying which action is running.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try

            Dim StrVal As Object
            StrVal = FnSaveValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)

            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Reject Action"
    ''' <summary>
    ''' Follows the same flow as the approval action, with message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try

            Dim StrVal As Object
            StrVal = FnSaveValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)

            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Confirm Action"
    ''' <summary>
    ''' Follows the same flow as the approval action, with message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try

            Dim StrVal As Object
            StrVal = FnSaveValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)

            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Execute Action"
    ''' <summary>
    ''' Unlike the save-style actions, this action does not reload from the dataset and does not
    ''' change the toolbar value or the clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrVal As Object
            StrVal = FnExecuteValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Print Action"
    ''' <summary>
    ''' On a "-1" result, the report is built from the URL column of the first row of TBLCONTROLDEF
    ''' in dsFlds. That needs dsFlds loaded and the table to hold at least one row; otherwise the
    ''' exception is rethrown to the caller.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim StrVal As Object
            StrVal = FnPrintValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim drDsflds As DataRow
                drDsflds = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drDsflds("URL"))
                drDsflds = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Process Delete Action"
    ''' <summary>
    ''' Reloads and updates the toolbar value like the save actions, but leaves the ViewState clear
    ''' flags with whatever value they already held.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim StrVal As Object
            StrVal = FnDeleteValues()
            If StrVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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
