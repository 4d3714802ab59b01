#Region " Imports "

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Math
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Mail.SmtpMail

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime

Imports Resources.ResourceManager


Imports System.Linq

Imports System.Web.Script.Serialization

Imports WELNONOFRW

Imports OM_FAS


Imports System.Web.UI.Page
Imports FAS_Tables


Imports DAL_FAS

Imports TTSelector.CtlCodeDetailSelector

#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fills ColnEntVar with one Collection per context value: each holds the value under the key
    ''' "INNERTEXT" and its own name under the key "NAME". Values come from session entries, from
    ''' positions of the pipe-separated hidden page value, or are fixed. GetEntColFrmStorage calls
    ''' this only when no array is stored for the current screen, and ProcConfirmAction later passes
    ''' the array to objXmlMsg.FuncSetXMLString.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' Bound 23 gives 24 slots, 0 to 23, and each one is filled below. A new entry needs a
            ' higher bound here, or the assignment to its index fails.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ' Collection.Add takes the item first and the key second, so "INNERTEXT" and "NAME"
            ' are lookup keys, not values. Each slot gets a fresh Collection, so the same two keys
            ' never collide within one slot.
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
            ' Positions 1, 2 and 4 of the hidden value are read as menu id, screen id and access
            ' rights, the same positions ProcBtnUp reads for MID, SCR and ACR.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts as the fixed "Z". The status, task, special, session-value
            ' and modification entries below start as empty strings.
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
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is stored as the unique id, so every screen opened in the
            ' same browser session gets the same value.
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
            ' The bare Throw rethrows the original exception with its stack intact, so the caller
            ' deals with the failure. Every method in this class ends the same way.
            Throw
        End Try
    End Sub

#Region "Menu Navigation"
    ''' <summary>
    ''' Asks ObjOmMgr for the menu entry above the current one. It builds that entry's URL and
    ''' registers a startup script that calls the client function FnLinkUp with it. The first
    ''' argument joins screen id, user id and the current time of day, so it differs on each call.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsUpMenuDetl As New DataSet
            dsUpMenuDetl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' With no table or no row, nothing is registered and the page stays where it is.
            If dsUpMenuDetl.Tables.Count > 0 AndAlso dsUpMenuDetl.Tables(0).Rows.Count > 0 Then
                Dim dr As DataRow
                dr = dsUpMenuDetl.Tables(0).Rows(0)

                Dim strMenuPath, strHref, strMenuType, strFunction, strTmpPath As String

                ' FnRetPageHdnVal reads from HdnPageQryStrVal, so the row's four fields are
                ' written into that control in the same pipe order and parsed with the same
                ' positions. The saved value is put back below; without that, later postbacks
                ' would build session keys from the other screen's id.
                strTmpPath = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                strHref = FnChkDBNull(dr("link"), "String").Trim
                strMenuType = FnChkDBNull(dr("MnuType"), "String").Trim
                ' A type "M" entry uses its link unchanged. Any other type gets the context
                ' appended: link "X.aspx", MId "10", ScrId "S1", MenuPath "A", AccessRights "RW"
                ' gives "X.aspx?ACR=RW&MID=10&SCR=S1&MPT=A".
                If strMenuType = "M" Then
                    strMenuPath = strHref
                Else
                    strMenuPath = strHref + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = strTmpPath
                dr = Nothing

                ' The URL sits inside single quotes in the script text. Page.RegisterStartupScript
                ' keeps only the first script registered under a given key in a request.
                strFunction = "<SCRIPT language='javascript'>" + "FnLinkUp('" + strMenuPath + "')" + "</SCRIPT>"
                RegisterStartupScript("UpMenu", strFunction)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but the row comes from FnGetTopMenuDetl and the script is
    ''' registered under "CloseMenu". It still calls FnLinkUp, so any change to the URL building
    ''' should be made in both methods.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsTopMenuDetl As New DataSet
            dsTopMenuDetl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTopMenuDetl.Tables.Count > 0 AndAlso dsTopMenuDetl.Tables(0).Rows.Count > 0 Then

                Dim dr As DataRow
                dr = dsTopMenuDetl.Tables(0).Rows(0)

                Dim strMenuPath, strHref, strMenuType, strFunction, strTmpPath As String

                strTmpPath = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dr("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dr("AccessRights"), "String").Trim
                strHref = FnChkDBNull(dr("link"), "String").Trim
                strMenuType = FnChkDBNull(dr("MnuType"), "String").Trim
                If strMenuType = "M" Then
                    strMenuPath = strHref
                Else
                    strMenuPath = strHref + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = strTmpPath
                dr = Nothing

                strFunction = "<SCRIPT language='javascript'>" + "FnLinkUp('" + strMenuPath + "')" + "</SCRIPT>"
                RegisterStartupScript("CloseMenu", strFunction)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Form Functions"

#Region " Set/Get Enrty Collocion Variable "
    ''' <summary>
    ''' Stores ColnEntVar in session under the screen id plus "EntColl", so each screen keeps its
    ''' own copy. GetEntColFrmStorage reads it back under the same key, so both must agree on the
    ''' key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            'Assign Enrty Collection Variable into session at the first op
            Dim strQryVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strQryVal + "EntColl") Is Nothing Then
                Session.Add(strQryVal + "EntColl", ColnEntVar)
            Else
                Session(strQryVal + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores ColnEntVar for the current screen, or rebuilds it with procInitEntVar when nothing
    ''' is stored. Either way the array is set afterwards. The cast needs the stored object to be a
    ''' Collection array.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            'Get Form Variable values from another forms
            Dim strQryVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strQryVal + "EntColl") Is Nothing Then
                ColnEntVar = CType(Session(strQryVal + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " Set/Get Dataset Collocion Variable "
    ''' <summary>
    ''' Same scheme as the entry collection, for dsFlds under the screen id plus "Dsflds". Add is
    ''' used when the key is absent, assignment when it exists.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            'Assign dsFlds into session at the first op
            Dim strQryVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strQryVal + "Dsflds") Is Nothing Then
                Session.Add(strQryVal + "Dsflds", dsFlds)
            Else
                Session(strQryVal + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' When nothing is stored, dsFlds keeps whatever it already holds. Unlike GetEntColFrmStorage,
    ''' this has no fallback that builds a value.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            'Get Form Variable values from another forms
            Dim strQryVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strQryVal + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strQryVal + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region " Refresh Sessions"
    ''' <summary>
    ''' Picks the display language: the browser language session entry when it is set, otherwise the
    ''' branch default. It also shows the session business date next to the server's current date,
    ''' calls FnRecModifyStatus(False) and reads the screen type from the SCRTYP query parameter.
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

            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Copies hidden-value positions 1 and 2 into the menu and screen hidden fields and shows
    ''' position 3 as the menu path. It then fills the header labels from session values.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)

            ' The VB & operator treats Nothing as an empty string, so a missing bank or branch
            ' name still yields text around the "-".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")

            LBLCmpName.Text = CType(Session("evCmpName"), String)
            tdPrdDesc.InnerText = CType(Session("evPrdDesc"), String)

            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch
            Throw
        End Try
    End Sub

#End Region
#Region " REGION FOR BUTTONS CLICK "

    ''' <summary>
    ''' Each button handler below follows one contract: the Fn call returns "-1" on success, and any
    ''' other result shows the message page keyed by the trimmed ToolTxt. On success, draft reloads
    ''' controls from dsFlds and prefixes ToolTxt and "#" to the toolbar state. It sets both clear
    ''' flags, marks the error text "-1" and shows the page with code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim StrTmp As Object = FnSaveValues()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On failure it returns at once. On success it reloads the controls but leaves both clear
    ''' flags False, so the fetched values stay. It then calls FnShowNonKeyFlds(False, True),
    ''' enables the buttons and puts focus on txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim StrTmp As Object = FnGetHistoryValues()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Differs from ProcGetHistoryAction only in calling FnShowNonKeyFlds(True, True) and in
    ''' setting no focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim StrTmp As Object = FnGetDraftValues()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' After a successful fetch it calls FnShowNonKeyFlds(False, False) and disables both key and
    ''' sub-key controls, so the fetched record cannot be rekeyed. Only the buttons are enabled, and
    ''' focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim StrTmp As Object = FnGetUnauthorised()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval, reject and confirm all save through FnSaveValues. In these handlers they differ
    ''' only in the message code passed afterwards and, for confirm, the reference step.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim StrTmp As Object = FnSaveValues()
            If StrTmp <> "-1" Then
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
    ''' <summary>
    ''' Same flow as ProcApprovalAction, ending with the code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim StrTmp As Object = FnSaveValues()

            If StrTmp <> "-1" Then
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
    ''' <summary>
    ''' After a successful save, it builds an XML string from ColnEntVar, dsFlds and StrErrMsg and
    ''' passes it with blnAllowOverride to objOMan.FnLSASMSG, which returns a string array.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim StrTmp As Object = FnSaveValues()
            Dim arrLSAS As String()
            Dim strTmpStr As String

            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                arrLSAS = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

                ' Element 0 "NO" means no reference is added. Otherwise every occurrence of
                ' element 1 in StrRtnErrMsg gets the reference appended: with {"123","Saved"},
                ' "Saved OK" becomes "Saved - LS AS Reference No :123 OK". This edit happens
                ' before the controls reload and the message page is shown.
                If arrLSAS(0) <> "NO" Then
                    strTmpStr = arrLSAS(1).ToString
                    StrRtnErrMsg = StrRtnErrMsg.Replace(strTmpStr, strTmpStr + " - LS AS Reference No :" + arrLSAS(0).ToString)
                End If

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
    ''' <summary>
    ''' Execute reloads no controls, leaves the toolbar state and clear flags unchanged, and on
    ''' success only marks the error text and shows code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrTmp As Object = FnExecuteValues()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success it takes the report URL from the first row of the TBLCONTROLDEF table in dsFlds.
    ''' A missing table or an empty table raises an exception, which the Catch rethrows. After
    ''' generating the report it moves focus to the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim StrTmp As Object = FnPrintValues()
            If StrTmp <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim dr As DataRow
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(dr("URL"))
                dr = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Delete reloads the controls and updates the toolbar state like the save handlers, but leaves
    ''' the ViewState clear flags unchanged before showing code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim StrTmp As Object = FnDeleteValues()
            If StrTmp <> "-1" Then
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
