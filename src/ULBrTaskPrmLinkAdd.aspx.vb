Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONOFRW
Imports System.IntPtr
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTLanguageSetUp
Imports WELNONOFRW.FRW.TTFlagSetup
Imports WELNONOFRW.FRW.TTDateSetup
Imports WELNONOFRW.FRW.TTNoSetup
Imports WELNONOFRW.FRW.TTLabelSetup
Imports WELNONOFRW.FRW.TTButtonSetup
Imports WELNONOFRW.FRW.TTGridCellMasking
Imports WELNONOFRW.FRW.TTGridCellMasking.TTGridMaskTextBox
Imports WELNONOFRW.GlobalMod

Imports WELNONO.DAL_WELNONO.clsWELNONO
Imports WELNONO.FAS.OM
Imports WELNONO.UIFAIList
Imports WELNONO.utility
Imports WELNONO.UIFAISearch.clsUIFAISearch
Imports WELNONO.UIFASearch.clsUIFASearch

Namespace WELNONO
    Partial Public Class UL_BrTaskPrmLink_Add
        Inherits System.Web.UI.Page

#Region "Global Declarations"


#Region "Variable declarations general to  screen"
        ''' <summary>
        ''' Language code chosen in ProcRefreshSessions: Session("evUsrBrwLang") when set, otherwise
        ''' Session("evBrDefLangId"). Page_Unload passes it to GetErrMsg, so a failure message
        ''' during unload is built in the same language.
        ''' </summary>
        Dim strlang As String
        Dim StrRtnErrMsg As String
        Dim StrXmlCaption As String
        Dim StrDetXmlSchema As String
        ''' <summary>
        ''' Dataset kept across postbacks in Session under the screen id plus "Dsflds"; see
        ''' AsgnDsfldsintoSession and GetDsfldsFrmSession.
        ''' </summary>
        Dim dsFlds As DataSet
        ''' <summary>
        ''' Array of 24 Collections, indexes 0 to 23, each holding one named value under the keys
        ''' "INNERTEXT" and "NAME". It is built by procInitEntVar and kept per screen in Session.
        ''' </summary>
        Dim ColnEntVar() As Collection
        Dim IsChildPage As Boolean
        Dim ActionTag As String

#End Region

#End Region

#Region "Controls"

        ''' <summary>
        ''' Pipe-separated context string. The code reads segment 1 as MId, 2 as ScrId, 3 as
        ''' MenuPath and 4 as AccessRights, the same order ProcBtnUp and ProcBtnClose write them in.
        ''' Most methods here read it, so it must be filled before any of them runs.
        ''' </summary>
        Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        ''' <summary>
        ''' Message text handed to FnShowMsgPage whenever an action method gets a result other than
        ''' "-1".
        ''' </summary>
        Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden
        ''' <summary>
        ''' Set to "-1" after each successful save, delete or execute, just before the message page
        ''' is shown with True.
        ''' </summary>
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

#End Region

#Region "Page UnLoad Destroy all variables"

        ''' <summary>
        ''' Drops the page's references when the request ends, including shared members declared
        ''' elsewhere in the class. If clearing fails, the exception is published, a message built
        ''' in strlang is stored in Session("TTErrMsg") and the browser is sent to the common error
        ''' page.
        ''' </summary>
        Private Sub Page_Unload(sender As Object, e As EventArgs) Handles Me.Unload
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
                Call FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                ' Err.Number and Err.Description are filled by the Visual Basic Err object when
                ' the Catch runs, so they describe the same exception as ex.
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
#End Region

#Region "Screen Level Declarations"


#End Region

#Region "procInitEntVar"

        ''' <summary>
        ''' Builds a fresh entity collection for the screen. ReDim without Preserve discards any
        ''' earlier array, so calling this after GetEntColFrmStorage would replace restored values.
        ''' Values come from Session, from segments 1, 2 and 4 of HdnPageQryStrVal, or from
        ''' literals. evOprtnTag starts as "Z", while the record status, task name, special values
        ''' and modified fields start empty.
        ''' </summary>
        Private Sub procInitEntVar()
            Try
                ReDim ColnEntVar(23)

                ColnEntVar(0) = New Collection
                ' Each Collection stores its value under "INNERTEXT" and its variable name under
                ' "NAME". A second Add with either key on the same Collection would throw, so each
                ' key is added only once.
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
                ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
                ColnEntVar(4).Add("evMnuId", "NAME")

                ColnEntVar(5) = New Collection
                ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
                ColnEntVar(5).Add("evScrId", "NAME")

                ColnEntVar(6) = New Collection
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
                ' The ASP.NET session id is stored here, so this value is the same for every page
                ' within one browser session.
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
#End Region

#Region "Button Up Procedure"

        ''' <summary>
        ''' Finds the parent menu entry for this screen and asks the browser to go there. The first
        ''' argument to FnGetUpMenuDetl joins the screen id, the user and the current time of day,
        ''' so repeated calls pass different strings. Nothing is registered when no table or no row
        ''' comes back.
        ''' </summary>
        Private Sub ProcBtnUp()
            Dim dsUp As DataSet
            Dim StrRedrTo As String
            Dim StrUpPth As String
            Dim RowUp As DataRow
            Dim StrMnuTyp As String
            Dim StrScript As String
            Dim strRestore As String

            Try
                dsUp = New DataSet
                dsUp = ObjOmMgr.FnGetUpMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                If dsUp.Tables.Count > 0 AndAlso dsUp.Tables(0).Rows.Count > 0 Then
                    RowUp = dsUp.Tables(0).Rows(0)
                    ' The target row's values are written into HdnPageQryStrVal so that
                    ' FnRetPageHdnVal can read them by position to build the query string. The
                    ' page's own value is then put back; without that restore, later code in this
                    ' request would see the target screen's ids.
                    strRestore = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(RowUp("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("AccessRights"), "String").Trim

                    StrUpPth = FnChkDBNull(RowUp("link"), "String").Trim
                    StrMnuTyp = FnChkDBNull(RowUp("MnuType"), "String").Trim

                    ' A menu-type entry ("M") is opened by its bare link, and any other type gets
                    ' the context in the query string. Example: MId "10", ScrId "S5", MenuPath
                    ' "A>B", AccessRights "RW" and link "X.aspx" give
                    ' "X.aspx?ACR=RW&MID=10&SCR=S5&MPT=A>B".
                    If StrMnuTyp = "M" Then
                        StrRedrTo = StrUpPth
                    Else
                        StrRedrTo = StrUpPth + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    HdnPageQryStrVal.Value = strRestore


                    RowUp = Nothing
                    ' The target URL is passed as a string literal to the client function
                    ' FnLinkUp, so the page's script has to provide that function.
                    StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrRedrTo + "')</SCRIPT>"
                    ' Registered under the key "UpMenu". ASP.NET emits only one startup script per
                    ' key, so a second registration with this key in the same request is ignored.
                    Page.RegisterStartupScript("UpMenu", StrScript)

                End If
            Catch ex As Exception
                Throw
            End Try

        End Sub
#End Region

#Region "Button Close Procedure"

        ''' <summary>
        ''' Follows the same steps as ProcBtnUp, but the target row comes from FnGetTopMenuDetl. The
        ''' script key "CloseMenu" differs from "UpMenu", so both scripts can be registered in one
        ''' request.
        ''' </summary>
        Private Sub ProcBtnClose()
            Dim dsClose As DataSet
            Dim StrRedrTo As String
            Dim StrUpPth As String
            Dim RowUp As DataRow
            Dim StrMnuTyp As String
            Dim StrScript As String
            Dim strRestore As String

            Try
                dsClose = New DataSet
                dsClose = ObjOmMgr.FnGetTopMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                If dsClose.Tables.Count > 0 Then
                    RowUp = dsClose.Tables(0).Rows(0)
                    strRestore = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(RowUp("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(RowUp("AccessRights"), "String").Trim

                    StrUpPth = FnChkDBNull(RowUp("link"), "String").Trim
                    StrMnuTyp = FnChkDBNull(RowUp("MnuType"), "String").Trim

                    If StrMnuTyp = "M" Then
                        StrRedrTo = StrUpPth
                    Else
                        StrRedrTo = StrUpPth + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = strRestore

                    RowUp = Nothing

                    StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrRedrTo + "')</SCRIPT>"
                    Page.RegisterStartupScript("CloseMenu", StrScript)

                End If
            Catch ex As Exception
                Throw
            End Try

        End Sub
#End Region

#Region "Assign Entity Variables to Session"
        ''' <summary>
        ''' Saves ColnEntVar under the screen id plus "EntColl", so each screen in one session keeps
        ''' its own set. Both branches end with the array stored under that key.
        ''' </summary>
        Private Sub AsgnEntColintoStorage()
            Try
                Dim strScrId As String
                strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScrId + "EntColl") Is Nothing Then
                    Session.Add(strScrId + "EntColl", ColnEntVar)
                Else
                    Session(strScrId + "EntColl") = ColnEntVar
                End If
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Get Entity Var Collection from Session"
        ''' <summary>
        ''' Restores the collection saved by AsgnEntColintoStorage, or builds a new one with
        ''' procInitEntVar when none is stored. On return, ColnEntVar holds one or the other.
        ''' HdnPageQryStrVal must already carry the screen id, because it forms the lookup key.
        ''' </summary>
        Private Sub GetEntColFrmStorage()
            Try
                Dim strScrId As String
                strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not (Session(strScrId + "EntColl") Is Nothing) Then
                    ColnEntVar = Session(strScrId + "EntColl")
                Else
                    procInitEntVar()
                End If
            Catch

                Throw
            End Try
        End Sub
#End Region

#Region "Asgn dataset structure into Session"
        ''' <summary>
        ''' Stores dsFlds under the screen id plus "Dsflds"; both branches end with the dataset
        ''' stored under that key.
        ''' </summary>
        Private Sub AsgnDsfldsintoSession()
            Try
                Dim strScrId As String
                strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScrId + "Dsflds") Is Nothing Then
                    Session.Add(strScrId & "Dsflds", dsFlds)
                Else
                    Session(strScrId + "Dsflds") = dsFlds
                End If
            Catch

                Throw
            End Try
        End Sub
#End Region

#Region "GetDsfldsFrmSession"
        ''' <summary>
        ''' Unlike GetEntColFrmStorage, this has no fallback. If nothing is stored for the screen,
        ''' dsFlds keeps whatever it held before.
        ''' </summary>
        Private Sub GetDsfldsFrmSession()
            Try
                Dim strScrid As String
                strScrid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not (Session(strScrid + "Dsflds") Is Nothing) Then
                    dsFlds = Session(strScrid + "Dsflds")
                End If
            Catch

                Throw
            End Try
        End Sub
#End Region

#Region "Procedure Refresh Sessions TempPeriod and Current Period"
        ''' <summary>
        ''' Sets strlang, then shows the business date from Session("evBusnsDt") and the server's
        ''' current date, and finally calls FnRecModifyStatus(False).
        ''' </summary>
        Private Sub ProcRefreshSessions()
            Try
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = CStr(Session("evUsrBrwLang"))
                Else
                    strlang = CStr(Session("evBrDefLangId"))
                End If

                tdBusDt.InnerText = CStr(Session("evBusnsDt"))
                sbDatePnl.InnerText = CStr(Now.Date)

                FnRecModifyStatus(False)

            Catch

                Throw
            End Try
        End Sub
#End Region

#Region "ProcAssignEntityVal"
        ''' <summary>
        ''' Copies segments 1 and 2 of HdnPageQryStrVal into their own hidden fields and shows
        ''' segment 3 as the menu path. The header cells take their values from Session.
        ''' </summary>
        Private Sub ProcAsgnEntValues()
            Try
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                tdBankName.InnerText = CStr(Session("evBnkName") & "-" & Session("evBrName"))
                LBLCmpName.Text = CStr(Session("evCmpName"))
                tdPrdDesc.InnerText = CStr(Session("evPrdDesc"))
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
            Catch

                Throw
            End Try
        End Sub
#End Region

#Region "Draft Action "

        ''' <summary>
        ''' Saves through FnSaveValues, which reports success with "-1". Any other result shows
        ''' ToolTxt through FnShowMsgPage and leaves the fields untouched. On success the form is
        ''' reloaded with FnRetriveFromDs, both ViewState clear flags are set to True, and message
        ''' "N" is shown.
        ''' </summary>
        Private Sub ProcDraftAction()
            Dim StrRetVal As Object

            Try
                ' StrRetVal is declared Object, so its comparison with "-1" is resolved late-bound
                ' at run time.
                StrRetVal = FnSaveValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try

        End Sub
#End Region

#Region "Procedure Get History Action"

        ''' <summary>
        ''' Loads history through FnGetHistoryValues. On "-1", both clear flags are set to False so
        ''' the loaded values stay, non-key fields are shown with FnShowNonKeyFlds(False, True), and
        ''' the buttons are enabled.
        ''' </summary>
        Private Sub ProcGetHistoryAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnGetHistoryValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)

            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Procedure Get Draft Action"


        ''' <summary>
        ''' Loads a draft through FnGetDraftValues, with the same success test and flag handling as
        ''' ProcGetHistoryAction. The only difference is that non-key fields are shown with
        ''' FnShowNonKeyFlds(True, True).
        ''' </summary>
        Private Sub ProcGetDraftAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnGetDraftValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)

                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Get Unauthorised procedure "

        ''' <summary>
        ''' Loads an unauthorised record through FnGetUnauthorised. On success the values are kept
        ''' and non-key fields are shown with both arguments False. FnEnableKeyCtls and
        ''' FnEnableSubKeyCtls get False, and only FnEnableBtnCtls gets True.
        ''' </summary>
        Private Sub ProcGetUnauthorised()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnGetUnauthorised()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)

            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Approval Action "

        ''' <summary>
        ''' Same body as ProcDraftAction, so any difference between the draft, approval, reject and
        ''' confirm actions lies in what FnSaveValues reads, not in this method.
        ''' </summary>
        Private Sub ProcApprovalAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnSaveValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try

        End Sub
#End Region

#Region "Reject Action "

        ''' <summary>
        ''' Identical to ProcApprovalAction: save with FnSaveValues, then on "-1" reload, set both
        ''' clear flags and show message "N".
        ''' </summary>
        Private Sub ProcRejectAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnSaveValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try

        End Sub
#End Region

#Region "Confirm Action "

        ''' <summary>
        ''' Same save, reload and clear sequence as the approval and reject actions, ending with
        ''' message "N" on success.
        ''' </summary>
        Private Sub ProcConfirmAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnSaveValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try
        End Sub
#End Region

#Region "Execute Action "

        ''' <summary>
        ''' Runs FnExecuteValues. Unlike the save actions, it neither reloads with FnRetriveFromDs
        ''' nor touches the ViewState clear flags, and on success it shows message "E" instead of
        ''' "N".
        ''' </summary>
        Private Sub ProcExecuteAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnExecuteValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            Catch
                Throw
            End Try

        End Sub
#End Region

#Region "Delete Action "

        ''' <summary>
        ''' Deletes through FnDeleteValues and reloads with FnRetriveFromDs on "-1". The ViewState
        ''' clear flags keep whatever value they already had, and message "N" is shown.
        ''' </summary>
        Private Sub ProcDeleteAction()
            Dim StrRetVal As Object
            Try
                StrRetVal = FnDeleteValues()
                If StrRetVal <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try

        End Sub
#End Region

    End Class
End Namespace
