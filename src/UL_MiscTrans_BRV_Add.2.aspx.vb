#Region "Imports Statements"

Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Color
Imports TTDataAPPLN
Imports TTApplication_Code

#End Region

Namespace WELNONO
Partial Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

    '-------------------------------------------------------------
    ' Private Functions/Procedures
    '-------------------------------------------------------------

#Region "Private Procedures"

    ''' <summary>
    ''' Initializes Entity Definition Array with INNERTEXT & NAME collection
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub procInitEntVar()
        ' Builds the 24-slot entity array (indexes 0 to 23) that the page later stores per screen
        ' and hands to the XML builder in ProcConfirmAction. Each slot is a Collection with two
        ' keyed items: "INNERTEXT" holds the value and "NAME" holds the entity name. Values come
        ' from Session, from positions of the hidden query-string value, or from fixed literals.
        Try
            ' ReDim without Preserve discards any earlier array, so every call rebuilds all 24
            ' slots from current Session and hidden-field values.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection()
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection()
            ' Position 1 of HdnPageQryStrVal is the menu id. ProcBtnUp builds that value in the
            ' order menu id | screen id | menu path | access rights, and every reader here uses
            ' positions 1 to 4 in that same order.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection()
            ' The operation tag always starts as the literal "Z". The empty entries below also
            ' start blank on every rebuild.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection()
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection()
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection()
            ' The ASP.NET session id is the same for every request in one session, so this value
            ' is shared by all pages and postbacks of that user session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection()
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection()
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection()
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection()
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection()
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection()
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' Rethrows with the original stack trace, so callers see the same exception as if
            ' there were no Try block.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the calling menu - to be customised by the developer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnUp()
        ' The empty DataSet created here is replaced by the manager call's result on the next
        ' statement.
        Dim dsMnu As New DataSet
        Try
            ' The first argument joins screen id, user id and current time of day, e.g. "S1" +
            ' "U1" + "10:15:30.1234567", so it differs on each call. The menu id, user id and job
            ' role are passed separately.
            dsMnu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + (Now.TimeOfDay.ToString()),
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String),
            CType(Session("evJobRole"), String))
            ' When no table or no row comes back, no script is registered and the page stays where
            ' it is.
            If dsMnu.Tables.Count > 0 AndAlso dsMnu.Tables(0).Rows.Count > 0 Then
                Dim drMnu As DataRow
                Dim valMnu As String
                drMnu = dsMnu.Tables(0).Rows(0)
                Dim tmpHdn As String
                ' The hidden value is saved because the next lines overwrite it with the target
                ' menu's fields, so that FnRetPageHdnVal can read them by position. It is restored
                ' from tmpHdn before the method ends.
                tmpHdn = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = CStr(FnChkDBNull(drMnu("MId"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("ScrId"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("MenuPath"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("AccessRights"), "String")).Trim

                Dim MenuLink As String
                MenuLink = CStr(FnChkDBNull(drMnu("link"), "String")).Trim
                Dim MenuLinkType As String
                MenuLinkType = CStr(FnChkDBNull(drMnu("MnuType"), "String")).Trim
                Dim strlink As String
                ' For MnuType "M" the raw link is used. Any other type gets the target's rights,
                ' menu id, screen id and path appended. For example, link "X.aspx", rights "A",
                ' MId "10", ScrId "S1" and path "P" give "X.aspx?ACR=A&MID=10&SCR=S1&MPT=P".
                If MenuLinkType = "M" Then
                    strlink = MenuLink
                Else
                    strlink = MenuLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Restoring here keeps this page's own menu and screen ids for the rest of the
                ' request; only the built link carries the target's values.
                HdnPageQryStrVal.Value = tmpHdn
                drMnu = Nothing
                valMnu = "<SCRIPT language='javascript'>FnLinkUp('" + strlink + "')</SCRIPT>"
                ' Navigation happens in the browser: the registered startup script calls FnLinkUp
                ' with the built link once the page renders.
                Page.RegisterStartupScript("UpMenu", valMnu)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Returns to the calling menu - to be customised by the developer
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcBtnClose()
        Dim dsMnu As New DataSet
        Try
            ' Same flow as ProcBtnUp except that the menu row comes from FnGetTopMenuDetl and the
            ' script is registered under the "CloseMenu" key. It still calls the same FnLinkUp
            ' client function.
            dsMnu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + (Now.TimeOfDay.ToString()),
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String),
            CType(Session("evJobRole"), String))
            If dsMnu.Tables.Count > 0 AndAlso dsMnu.Tables(0).Rows.Count > 0 Then
                Dim drMnu As DataRow
                Dim valMnu As String
                drMnu = dsMnu.Tables(0).Rows(0)
                Dim tmpHdn As String
                tmpHdn = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = CStr(FnChkDBNull(drMnu("MId"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("ScrId"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("MenuPath"), "String")).Trim + "|"
                HdnPageQryStrVal.Value += CStr(FnChkDBNull(drMnu("AccessRights"), "String")).Trim

                Dim MenuLink As String
                MenuLink = CStr(FnChkDBNull(drMnu("link"), "String")).Trim
                Dim MenuLinkType As String
                MenuLinkType = CStr(FnChkDBNull(drMnu("MnuType"), "String")).Trim
                Dim strlink As String
                If MenuLinkType = "M" Then
                    strlink = MenuLink
                Else
                    strlink = MenuLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Puts back this page's own hidden value after the target menu's fields have been
                ' used to build the link.
                HdnPageQryStrVal.Value = tmpHdn
                drMnu = Nothing
                valMnu = "<SCRIPT language='javascript'>FnLinkUp('" + strlink + "')</SCRIPT>"
                Page.RegisterStartupScript("CloseMenu", valMnu)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub


    ''' <summary>
    ''' Creates entity collection array in the session [One time Operation] [in each page]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnEntColintoStorage()
        ' The session key is the screen id plus "EntColl", so each screen keeps its own entity
        ' array. Either branch leaves the session holding the current ColnEntVar.
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrId + "EntColl") Is Nothing Then
                Session.Add(strScrId + "EntColl", ColnEntVar)
            Else
                Session(strScrId + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Gets entity collection array from the session [every instance in each page]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When the session has no array for this screen, a fresh one is built. It is not
            ' written back here, so AsgnEntColintoStorage must run for the rebuilt array to
            ' persist.
            If Not Session(strScrId + "EntColl") Is Nothing Then
                ColnEntVar = CType(Session(strScrId + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Creates Control Definition Dataset in the session [One time Operation] [in each page]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnDsfldsintoSession()
        ' Mirrors AsgnEntColintoStorage for the control-definition DataSet, using the key screen
        ' id plus "Dsflds".
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strScrId + "Dsflds") Is Nothing Then
                Session.Add(strScrId + "Dsflds", dsFlds)
            Else
                Session(strScrId + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Gets Control Definition Dataset from the session [every instance in each page]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Unlike GetEntColFrmStorage there is no fallback: with no session entry, dsFlds keeps
            ' whatever value it already had.
            If Not Session(strScrId + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strScrId + "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes Session values of Entity Variables
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language wins when present; otherwise the branch default language id is
            ' used.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = CType(Session("evUsrBrwLang"), String)
            Else
                strlang = CType(Session("evBrDefLangId"), String)
            End If

            tdBusDt.InnerText = CType(Session("evBusnsDt"), String)
            ' Shows the server's current date, converted to text with the current culture. It is
            ' independent of the business date shown just above.
            sbDatePnl.InnerText = CType(Now.Date(), String)
            FnRecModifyStatus(False)
            ' StrScrType is Nothing when the SCRTYP query-string parameter is absent.
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Assigns the general values of Page Directives from TTconstants (qrystring) to the page variable [To be Modified in each page as per requirement]
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcAsgnEntValues()
        Try
            ' Copies menu id and screen id from the packed hidden value into their own hidden
            ' fields, and shows the menu path text.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            ' The VB & operator treats a missing session value as an empty string, so with no bank
            ' name this shows "-" followed by the branch name.
            tdBankName.InnerText = CType(Session("evBnkName") & "-" & Session("evBrName"), String)
            LBLCmpName.Text = CType(Session("evCmpName"), String)

            tdPrdDesc.InnerText = CType(Session("evPrdDesc"), String)
            sbUsrPnl.InnerText = CType(Session("evUsrId") & "[" & Session("evJobRole") & "]", String)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Procedure which is to be activated according to commands triggered in the Action menu
    ''' </summary>
    ''' <remarks></remarks>
#Region "Action Menu Procedures"

    ''' <summary>
    ''' All action procedures share one pattern: a Fn... call returns "-1" on the completion path,
    ''' and any other value shows the ToolTxt message with False. On completion, the record is
    ''' reloaded, the toolbar change list is updated, and a status code is passed to FnShowMsgPage
    ''' with True.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strSpName As Object
            strSpName = FnSaveValues()

            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' The tool text is prepended with "#" on each completed action, so entries
                ' accumulate newest first. For example, "Draft" with an existing "Get#" gives
                ' "Draft#Get#".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Both clear flags are set to True, so key and non-key fields are cleared after a
                ' draft save; the retrieval actions below set them to False instead.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcGetHistoryAction()
        Try
            Dim strSpName As Object
            ' A completed history fetch keeps fields filled, shows non-key fields with arguments
            ' (False, True), enables buttons and moves focus to txtGetIt.
            strSpName = FnGetHistoryValues()

            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcGetDraftAction()
        Try
            Dim strSpName As Object
            ' Differs from the history fetch only in passing True as the first FnShowNonKeyFlds
            ' argument and in leaving focus unchanged.
            strSpName = FnGetDraftValues()

            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcGetUnauthorised()
        Try
            Dim strSpName As Object

            ' Besides the history-style display, this path also disables key and sub-key controls
            ' and shows non-key fields with (False, False).
            strSpName = FnGetUnauthorised()

            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcApprovalAction()
        Try
            Dim strSpName As Object

            ' Approval goes through the same FnSaveValues call as draft and reject; only the
            ' status code passed to FnShowMsgPage differs ("F", "AP", "R").
            strSpName = FnSaveValues()
            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim strSpName As Object

            ' Same save path as approval, reported with status code "R".
            strSpName = FnSaveValues()
            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub ProcConfirmAction()
        Dim strSpName As Object
        Dim arrParmList As String()

        Try
            ' Confirm saves first, and only on the completion path sends the XML built from
            ' ColnEntVar, dsFlds and StrErrMsg to FnLSASMSG.
            strSpName = FnSaveValues()
            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                arrParmList = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg),
                blnAllowOverride)

                ' Element 0 "NO" skips the reference. Otherwise element 1 is text expected in
                ' StrRtnErrMsg, and every occurrence gets the reference appended. For example,
                ' {"123","Saved"} turns "Saved OK" into "Saved - LS AS Reference No :123 OK".
                If arrParmList(0) <> "NO" Then
                    Dim objString As String = arrParmList(1).ToString

                    StrRtnErrMsg = StrRtnErrMsg.Replace(objString, objString & " - LS AS Reference No :" & arrParmList(0).ToString)

                End If

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcExecuteAction()
        Try
            Dim strSpName As Object

            ' Execute neither reloads the record nor touches the toolbar list or clear flags; it
            ' only reports "E" on completion.
            strSpName = FnExecuteValues()
            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcPrintAction()
        Dim drFlds As DataRow

        Try
            Dim strSpName As Object

            strSpName = FnPrintValues()
            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' The report URL is read from the first row of the TBLCONTROLDEF table. An empty
                ' table raises an exception, which is rethrown to the caller.
                drFlds = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CType(drFlds("URL"), String))
                drFlds = Nothing
                ' After the report is generated, focus returns to the first control; no message
                ' page is shown on this path.
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub ProcDeleteAction()
        Try
            Dim strSpName As Object

            ' Delete reloads and reports "D" but leaves the ClrKeyFlds and ClrNonKeyFlds values
            ' from earlier requests unchanged in ViewState.
            strSpName = FnDeleteValues()

            If strSpName <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#End Region

End Class
End Namespace
