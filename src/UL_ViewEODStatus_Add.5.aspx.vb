Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Math
Imports System.Web.HttpContext

Imports WELNONO
Imports WELNONO.ColServices
Imports WELNONOFRW.FRW.TTDbOperation
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTFormatText
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.XMLFields
Imports WELNONO.FAS.OM


Namespace WELNONO
Partial Public Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page

#Region "TTControls Declarations"
#End Region

#Region "Variables Declaration"
#End Region

#Region "Procedures and Functions"
    ''' <summary>
    ''' Runs when the page unloads and drops every page-level reference by setting it to Nothing. If
    ''' that throws, the exception is published, a message built in strlang is stored under
    ''' Session("TTErrMsg"), and the request is redirected to the shared error page.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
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
            ' strlang is itself in the list above. If the failure comes after it was set to
            ' Nothing, the message lookup gets Nothing as its language.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Builds ColnEntVar, the per-screen table of named values. Each of its 24 slots (indices 0 to
    ''' 23) is a Collection holding two keyed items: the value under "INNERTEXT" and its variable
    ''' name under "NAME". Readers look items up by those two keys, so both must be present in every
    ''' slot.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards any earlier contents. The upper bound 23 must match
            ' the highest slot filled below.
            ReDim ColnEntVar(23)

            ' Each slot gets a fresh Collection because Collection.Add throws when a key is added
            ' twice to the same collection.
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
            ' Menu id, screen id (slot 5) and access rights (slot 14) come from the hidden
            ' query-string field rather than Session, so they follow the screen being shown.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts as the literal "Z". The status, task, OM and modified-by
            ' slots start as empty strings.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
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
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is stored as the unique id, so it stays the same for every
            ' request in one browser session.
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
        Catch
            Throw
        End Try
    End Sub

#Region "Button Procedures"
    ''' <summary>
    ''' Finds the menu entry above the current one and registers client script that navigates there
    ''' through FnLinkUp. Nothing is emitted when the returned DataSet has no tables.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim LinkPath As String
        Dim strScript As String
        Dim PgLinkPath As String
        Dim LnkMnType As String
        Dim tmpQStr As String
        Dim tmpActualPath As String
        Dim dsUpDetl As DataSet
        Dim drPrevRows As DataRow
        Try
            dsUpDetl = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day (for
            ' example "…" & "14:03:22.1234567"). The string therefore differs on each call.
            dsUpDetl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) + Session("evUsrId") + (Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Session("evUsrId"), Session("evJobRole"))
            If dsUpDetl.Tables.Count > 0 Then
                ' Only the first row of the first table is used.
                drPrevRows = dsUpDetl.Tables(0).Rows(0)
                ' The hidden value is saved and then temporarily rebuilt as
                ' "MId|ScrId|MenuPath|AccessRights" from the target row. The FnRetPageHdnVal calls
                ' below then read the target entry's fields instead of the current page's.
                tmpQStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drPrevRows("MId"), "String").Trim + "|" 'MID
                HdnPageQryStrVal.Value += FnChkDBNull(drPrevRows("ScrId"), "String").Trim + "|" 'SCRNID
                HdnPageQryStrVal.Value += FnChkDBNull(drPrevRows("MenuPath"), "String").Trim + "|" ' MPATH
                HdnPageQryStrVal.Value += FnChkDBNull(drPrevRows("AccessRights"), "String").Trim ' ACCESS RIGHTS

                LinkPath = FnChkDBNull(drPrevRows("link"), "String").Trim
                LnkMnType = FnChkDBNull(drPrevRows("MnuType"), "String").Trim
                ' When MnuType is "M", the link is used unchanged. Otherwise ACR, MID, SCR and MPT
                ' from the target row are appended as query parameters.
                If LnkMnType = "M" Then
                    tmpActualPath = LinkPath
                Else
                    tmpActualPath = LinkPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT)
                End If
                ' Restores the page's own hidden value so later code on this request still sees
                ' the current screen's menu and screen ids.
                HdnPageQryStrVal.Value = tmpQStr
                drPrevRows = Nothing
                ' The path is placed inside a single-quoted JavaScript string argument to
                ' FnLinkUp. With RegisterStartupScript, a second registration under the same key
                ' in one request is ignored.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & tmpActualPath & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
                Exit Sub
            Else
                Exit Sub
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but it takes the top menu entry from FnGetTopMenuDetl and registers
    ''' its script under a different key.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim LinkPath As String
        Dim strScript As String
        Dim PgLinkPath As String
        Dim LnkMnType As String
        Dim tmpQStr As String
        Dim tmpActualPath As String
        Dim dsCloseDetl As DataSet
        Dim drTopRows As DataRow

        Try
            dsCloseDetl = New DataSet

            ' Builds the first argument the same way as in ProcBtnUp: screen id, user id and
            ' current time of day.
            dsCloseDetl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) + Session("evUsrId") + (Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID), Session("evUsrId"), Session("evJobRole"))

            If dsCloseDetl.Tables.Count > 0 Then
                drTopRows = dsCloseDetl.Tables(0).Rows(0)

                tmpQStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drTopRows("MId"), "String").Trim + "|" 'MID
                HdnPageQryStrVal.Value += FnChkDBNull(drTopRows("ScrId"), "String").Trim + "|" 'SCRNID
                HdnPageQryStrVal.Value += FnChkDBNull(drTopRows("MenuPath"), "String").Trim + "|" ' MPATH
                HdnPageQryStrVal.Value += FnChkDBNull(drTopRows("AccessRights"), "String").Trim ' ACCESS RIGHTS

                LinkPath = FnChkDBNull(drTopRows("link"), "String").Trim
                LnkMnType = FnChkDBNull(drTopRows("MnuType"), "String").Trim

                ' Uses the same rule as ProcBtnUp: menu type "M" navigates to the bare link, and
                ' any other type gets the four query parameters.
                If LnkMnType = "M" Then
                    tmpActualPath = LinkPath
                Else
                    tmpActualPath = LinkPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.ACR) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT)
                End If
                HdnPageQryStrVal.Value = tmpQStr
                drTopRows = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & tmpActualPath & "')</SCRIPT>"
                ' The key "CloseMenu" differs from "UpMenu", so both scripts could be registered
                ' in one request without one suppressing the other.
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "EntColl Storing/Retriving procedures"

    ''' <summary>
    ''' Saves ColnEntVar in Session under the screen id followed by "EntColl". Each screen therefore
    ''' keeps its own copy for the life of the session.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim strScrId As String
        Try
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            ' Both branches leave the current ColnEntVar stored under the key. Add is used when
            ' the key is absent, and the indexer replaces an existing entry.
            If (Session(strScrId & "EntColl") Is Nothing) Then
                Session.Add(strScrId & "EntColl", ColnEntVar)
            Else
                Session(strScrId & "EntColl") = ColnEntVar
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads ColnEntVar from Session for the current screen id. When nothing is stored yet, it
    ''' rebuilds the defaults instead.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim strScrId As String
        Try
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)

            ' The lookup depends on the hidden field's screen id. HdnPageQryStrVal must already
            ' hold the right value before this runs.
            If (Session(strScrId & "EntColl") IsNot Nothing) Then
                ColnEntVar = Session(strScrId & "EntColl")
            Else
                ' The fallback only builds the collection. It does not store it, so
                ' AsgnEntColintoStorage is still needed to persist it.
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Dsflds Storing/Retriving procedures"
    ''' <summary>
    ''' Stores dsFlds in Session under the screen id followed by "Dsflds", using the same
    ''' add-or-replace pattern as AsgnEntColintoStorage.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strScrId As String
        Try
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            If (Session(strScrId & "Dsflds") Is Nothing) Then
                Session.Add(strScrId & "Dsflds", dsFlds)
            Else
                Session(strScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores dsFlds for the current screen from Session.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim strScrId As String
        Try
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR)
            ' Unlike GetEntColFrmStorage, there is no fallback. If nothing is stored, dsFlds keeps
            ' whatever value it already had, which may be Nothing.
            If (Session(strScrId & "Dsflds") IsNot Nothing) Then
                dsFlds = Session(strScrId & "Dsflds")
            End If
        Catch
            Throw
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the per-request display state: it chooses the language, fills the business-date
    ''' and today's-date panels, and calls FnRecModifyStatus with False.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language stored in Session takes precedence. The branch default language
            ' is used only when that entry is Nothing.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies the menu and screen ids from the hidden query-string value into their own hidden
    ''' fields and fills the header labels from session values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Dim lsAppName As String
        Dim lsPrdDesc As String
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MID) 'MID
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.SCR) 'SCRNID
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enu_HQSTRS.MPT) 'MPATH
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub

#Region "Action Procedures"

    ''' <summary>
    ''' Each action procedure follows the same pattern. It calls one Fn…Values function and compares
    ''' the result with the string "-1". On any other result it shows the ToolTxt message with False
    ''' and stops. On "-1" it runs its success steps.
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnSaveValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                ' On success, both key and non-key fields are flagged in ViewState for clearing,
                ' HdnErrMsgTxt is set to "-1", and message code "N" is shown with True.
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values. On success it keeps the loaded fields on screen by turning both clear
    ''' flags off.
    ''' </summary>
    Private Sub ProcGetHistoryAction()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnGetHistoryValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' History shows non-key fields with False as the first argument. Draft retrieval
                ' uses True in the same position, and the unauthorised view uses False for both
                ' arguments.
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a saved draft and keeps its values on screen. It differs from ProcGetHistoryAction
    ''' only in the first argument passed to FnShowNonKeyFlds.
    ''' </summary>
    Private Sub ProcGetDraftAction()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnGetDraftValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads an unauthorised record for review. On success it also calls FnEnableKeyCtls and
    ''' FnEnableSubKeyCtls with False before enabling the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnGetUnauthorised()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same body as ProcDraftAction: save through FnSaveValues, then reload and flag all fields for
    ''' clearing when the result is "-1".
    ''' </summary>
    Private Sub ProcApprovalAction()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnSaveValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Identical steps to ProcApprovalAction.
    ''' </summary>
    Private Sub ProcRejectAction()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnSaveValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Identical steps to ProcApprovalAction.
    ''' </summary>
    Private Sub ProcConfirmAction()

        Dim strACTIONSTATUS As Object

        Try
            strACTIONSTATUS = FnSaveValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs FnExecuteValues. On success it does not reload from the dataset or touch the clear
    ''' flags, and it shows message code "E" rather than "N".
    ''' </summary>
    Private Sub ProcExecuteAction()

        Dim strACTIONSTATUS As Object
        Try
            strACTIONSTATUS = FnExecuteValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Runs FnDeleteValues and, on success, reloads from the dataset and shows message code "N".
    ''' </summary>
    Private Sub ProcDeleteAction()

        Dim strACTIONSTATUS As Object

        Try
            strACTIONSTATUS = FnDeleteValues()
            If strACTIONSTATUS <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                ' No clear flags are set here, so ClrKeyFlds and ClrNonKeyFlds keep whatever
                ' values ViewState already holds.
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
