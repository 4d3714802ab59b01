#Region "Namespaces"
#Region "System Directives"
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data.SqlClient
Imports System.Web.Configuration

#End Region

#Region "WELNONO/OTHERS Directive"
Imports Microsoft.VisualBasic
Imports WELNONOFRW.frw
Imports WELNONO.SAM
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTConstants
Imports TTDateWeb.DATETIMECONTROL
Imports TTDateWeb.CDAL_Date.DATE_OBJECTS
Imports WELNONOFRW.TTEventHandler.TTEventHandler
#End Region
#End Region

Namespace WELNONO
Partial Public Class UL_TaskEntity_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Drives a task-entity view page by building per-user context from session state and a
    ''' pipe-separated hidden field into an array of keyed collections. It keeps that array, and a
    ''' field dataset, in session under keys prefixed by the current screen id, and fills header
    ''' labels from the same sources. Navigation handlers look up a parent or top menu entry, build
    ''' its URL and emit a client script that opens it, then restore the hidden field. Each action
    ''' handler runs one save, fetch, execute or delete routine and branches on whether the result
    ''' is the string "-1". On unload, page fields are reset, and a failure there is published and
    ''' redirects to the shared error page.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Each field is set to Nothing; for value-type fields such as the Boolean ones this
            ' resets them to their default value rather than releasing anything.
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing 'NPR048
            blnAllowOverride = Nothing 'NPR048
            StrRtnErrMsg = Nothing  'NPR048
            StrXmlCaption = Nothing  'NPR048
            StrDetXmlSchema = Nothing   'NPR106
            dsFlds = Nothing    'NPR091
            objAudTrl = Nothing 'NPR091
            objSecurity = Nothing   'NPR091
            ObjWELNONO = Nothing 'NPR091 - NPR100
            objXmlMsg = Nothing 'NPR091
            ObjOmMgr = Nothing 'NPR054
            ColnEntVar = Nothing    'NPR092
            blnHasChildPage = Nothing 'NPR106
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            'CODE TO THROW EXCEPTION TO GLOBAL EXCEPTION MANAGER OF THE FRAMEWORK -STARTS- (WBB241)
            ExceptionManager.Publish(ex)
            'CODE TO THROW EXCEPTION TO GLOBAL EXCEPTION MANAGER OF THE FRAMEWORK -ENDS- (WBB241)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' The error text goes into session under "TTErrMsg" before the redirect, because no
            ' other value is passed to the error page from here.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the entity variable array, in which every slot is a Collection holding its value
    ''' under key "INNERTEXT" and its variable name under key "NAME".
    ''' </summary>
    Private Sub procInitEntVar() 'NPR017 --- SATRT
        Try
            ' ReDim with upper bound 23 creates 24 slots, indices 0 to 23, and discards any
            ' earlier contents; a slot not filled below would stay Nothing.
            ReDim ColnEntVar(23) 'NPR092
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
            ' Menu id and screen id come from positions 1 and 2 of the hidden field rather than
            ' from session, so they follow whichever screen the hidden field describes.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' Slot 6 gets the fixed value "Z", while slots given "" start out empty.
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
            'NPR092--START
            ColnEntVar(14) = New Collection
            ' Position 4 of the hidden field is access rights, matching the order ProcBtnUp writes
            ' it in: MId, ScrId, MenuPath, AccessRights.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is used here, so this value is the same for every request in
            ' one session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")  'GENERATE USER SESSION.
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
            'NPR092--END

        Catch
            ' A bare Throw rethrows with the original stack trace; each method below it uses the
            ' same pattern so errors reach the caller's handler.
            Throw
        End Try
    End Sub 'NPR017 --- END
    ''' <summary>
    ''' Finds the parent menu entry for the current menu and screen, and opens it on the client
    ''' through FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsTxnDtl As New DataSet
        Dim strMenuPath As String, strOpenPgPath As String
        Dim strMnuType As String
        Dim Result As String
        Try
            ' The first argument joins screen id, user id and the time of day; for example screen
            ' "S1" and user "U1" at 10:15:30.1234567 give "S1U110:15:30.1234567".
            dsTxnDtl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTxnDtl.Tables.Count > 0 Then
                ' Only the first row is read, and any further rows are ignored.
                Dim drTxnDtl As DataRow = dsTxnDtl.Tables(0).Rows(0)
                ' The current hidden value is saved because the next lines overwrite it, so that
                ' FnRetPageHdnVal reads the target entry's parts while the URL is built.
                Dim PageQry As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drTxnDtl("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("AccessRights"), "String").Trim
                strMenuPath = FnChkDBNull(drTxnDtl("link"), "String").Trim
                strMnuType = FnChkDBNull(drTxnDtl("MnuType"), "String").Trim
                ' Menu type "M" uses the link as is, and any other type gets query parameters;
                ' link "x.aspx", rights "RW", menu "10", screen "20" and path "A>B" give
                ' "x.aspx?ACR=RW&MID=10&SCR=20&MPT=A>B".
                If strMnuType = "M" Then
                    strOpenPgPath = strMenuPath
                Else
                    strOpenPgPath = strMenuPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Restoring the saved value keeps this page on its own menu and screen; without
                ' it, later reads of positions 1 to 4 would return the target entry's values.
                HdnPageQryStrVal.Value = PageQry
                drTxnDtl = Nothing
                Result = "<SCRIPT language='javascript'>FnLinkUp('" + strOpenPgPath + "')</SCRIPT>"
                ' The key "UpMenu" means a second registration under the same key in one response
                ' is ignored.
                RegisterStartupScript("UpMenu", Result)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcBtnUp but asks for the top menu entry and registers its script
    ''' under "CloseMenu"; the script still calls FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTxnDtl As New DataSet
        Dim strMenuPath As String, strOpenPgPath As String
        Dim strMnuType As String
        Dim Result As String
        Try
            dsTxnDtl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTxnDtl.Tables.Count > 0 Then
                Dim drTxnDtl As DataRow = dsTxnDtl.Tables(0).Rows(0)
                Dim PageQry As String = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drTxnDtl("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drTxnDtl("AccessRights"), "String").Trim
                strMenuPath = FnChkDBNull(drTxnDtl("link"), "String").Trim
                strMnuType = FnChkDBNull(drTxnDtl("MnuType"), "String").Trim
                If strMnuType = "M" Then
                    strOpenPgPath = strMenuPath
                Else
                    strOpenPgPath = strMenuPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Restored as in ProcBtnUp so that the page's own ids stay in the hidden field.
                HdnPageQryStrVal.Value = PageQry
                drTxnDtl = Nothing
                Result = "<SCRIPT language='javascript'>FnLinkUp('" + strOpenPgPath + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", Result)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores the array in session under the screen id followed by "EntColl", so different screens
    ''' in one session keep separate arrays.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strMenu As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches end with the array stored under the key; the test only separates the
            ' first store from a replacement.
            If Session(strMenu + "EntColl") Is Nothing Then
                Session.Add(strMenu + "EntColl", ColnEntVar)
            Else
                Session(strMenu + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reads back what AsgnEntColintoStorage stored for this screen, or rebuilds the array from
    ''' session and the hidden field when nothing is stored yet.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strMenu As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strMenu + "EntColl") Is Nothing Then
                ColnEntVar = Session(strMenu + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same screen-keyed storage pattern for dsFlds, with the key suffix "Dsflds".
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strMenu As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strMenu + "Dsflds") Is Nothing Then
                Session.Add(strMenu + "Dsflds", dsFlds)
            Else
                Session(strMenu + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strMenu As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When nothing is stored, dsFlds keeps whatever value it already had, unlike
            ' GetEntColFrmStorage, which rebuilds its array.
            If Not Session(strMenu + "Dsflds") Is Nothing Then
                dsFlds = Session(strMenu + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcRefreshSessions()
        Try
            'DEFAULT LANGUAGE OF BRANCH
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            'BUSINESS DATE
            tdBusDt.InnerText = Session("evBusnsDt")
            ' SYSTEM DATE
            sbDatePnl.InnerText = Now.Date
            ' SETTING RECORD MODIFICATION STATUS TO FALSE-START
            FnRecModifyStatus(False)
            ' SETTING RECORD MODIFICATION STATUS TO FALSE-END
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcAsgnEntValues()
        'ON QUERY STRING
        'Checks for forms POST data FROM MENU for login in USER
        ' LOADS QUERY STRIN IN FIELDS, AND SESSIONS -START
        Try
            ' Menu and screen ids are copied into their own hidden controls so they are kept apart
            ' from the combined hidden field.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'GEBERAL DETAILS IN VARIABLES
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' With &, a missing session entry counts as an empty string, so a missing branch name
            ' gives "BankName-".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName") 'NPR026
            'NPR047 START
            tdPrdDesc.InnerText = Session("evPrdDesc")
            'NPR047 END
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On result "-1", reloads fields from the dataset, flags key and non-key fields for clearing,
    ''' sets HdnErrMsgTxt to "-1" and shows message code "N"; any other result passes the trimmed
    ''' ToolTxt value to FnShowMsgPage instead.
    ''' </summary>
    Private Sub ProcDraftAction()
        'NPR048 START
        Try
            ' Results are compared as strings, so only the exact text "-1" takes the first branch.
            Select Case FnSaveValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("N", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' Unlike the save actions, both view-state flags are set to False here, and FnShowNonKeyFlds
    ''' receives False and True.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        'NPR048 START
        Try
            Select Case FnGetHistoryValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, True)
                    FnEnableBtnCtls(True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' Differs from ProcGetHistoryAction only in calling FnGetDraftValues and passing True as the
    ''' first argument to FnShowNonKeyFlds.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        'NPR048 START
        Try
            Select Case FnGetDraftValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' FnEnableKeyCtls and FnEnableSubKeyCtls get False while FnEnableBtnCtls gets True; this is
    ''' the only handler here that calls the first two.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        'NPR048 START
        Try
            Select Case FnGetUnauthorised() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, False)
                    FnEnableKeyCtls(False)
                    FnEnableSubKeyCtls(False)
                    FnEnableBtnCtls(True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub
    ''' <summary>
    ''' Runs the same steps as ProcDraftAction; FnSaveValues is called with no argument, so this
    ''' handler does not tell it which action was chosen.
    ''' </summary>
    Private Sub ProcApprovalAction()
        'NPR048 START
        Try
            Select Case FnSaveValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("N", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' Identical in steps to ProcApprovalAction, including the call to FnSaveValues with no
    ''' argument.
    ''' </summary>
    Private Sub ProcRejectAction()
        'NPR048 START
        Try
            Select Case FnSaveValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("N", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' Identical in steps to ProcApprovalAction and ProcRejectAction.
    ''' </summary>
    Private Sub ProcConfirmAction()
        'NPR048 START
        Try
            Select Case FnSaveValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("N", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' Does not call FnRetriveFromDs or set the clear flags, and on "-1" it shows message code "E"
    ''' rather than "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        'NPR048 START
        Try
            Select Case FnExecuteValues() 'NPR083
                Case "-1"
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

    ''' <summary>
    ''' On "-1", reloads from the dataset and shows "N" like the save actions, but leaves the
    ''' ClrKeyFlds and ClrNonKeyFlds view-state values untouched.
    ''' </summary>
    Private Sub ProcDeleteAction()
        'NPR048 START
        Try
            Select Case FnDeleteValues() 'NPR083
                Case "-1"
                    FnRetriveFromDs()
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("N", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
            End Select
        Catch
            Throw
        End Try
        'NPR048 END
    End Sub

End Class
End Namespace
