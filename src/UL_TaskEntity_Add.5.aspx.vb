#Region " Imports "

Imports System.Xml.XPath
Imports System.Data.SqlClient

Imports TTConstants.RULES_CONTENT_CONFIGURATION_CONSTANTS
Imports TTConstants.AUDITCONSTANTS
Imports TTConstants.TTErrorcodes
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW

Imports TTDataLayer.BS

#End Region

Namespace WELNONO
    Partial Public Class UL_TaskEntity_Add
        Inherits System.Web.UI.Page


#Region " Page Unload "

        ''' <summary>
        ''' Runs when the page unloads and sets the page-level fields to Nothing so that they hold
        ''' no references after the response. blnAllowOverride is reset to False rather than
        ''' Nothing. If anything fails, the exception is published, a language-aware message built
        ''' from the VB Err object is stored in Session("TTErrMsg"), and the user is redirected to
        ''' the shared error page.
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

#End Region

#Region "Events"

        ''' <summary>
        ''' Handles a change of the task type dropdown. FnUIEventRtnFuncs is given the control and
        ''' event names, and any result other than "-1" is treated as a failure. On failure the
        ''' handler shows the message page and returns early. On success it reloads from the
        ''' dataset, syncs session values from the OM layer, and runs any special script that was
        ''' returned.
        ''' </summary>
        Private Sub CBOTaskType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBOTaskType.SelectedIndexChanged

            Try
                CBOTaskType.Attributes.Add("OnSelectedIndexChanged", "fnOnProcessStart();")
                ' StrRetVal is declared as Object, so comparing it with "-1" is late-bound. A
                ' numeric or string -1 both count as success.
                Dim StrRetVal As Object = FnUIEventRtnFuncs("CBOTaskType", "SelectedIndexChanged")
                If StrRetVal <> "-1" Then
                    ' Packs a flag and the source control into one value separated by '#', so
                    ' later code can tell which control raised the postback.
                    ViewState("IsFromEvent") = "True#CBOTaskType"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    ' Called with the current field dataset just before leaving on the failure
                    ' path. The success-path steps below do not run.
                    FnGetOMTaskGroup(dsFlds)

                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ' Runs only on success, after FnRetriveFromDs, so the entity values read below
                ' reflect the reloaded data.
                FnAssgnSessValFrmOM()
                ' evOMSplValue is looked up twice, once to test it and once to use it. A blank
                ' value means no script is registered.
                If FnRtnColValue("evOMSplValue") <> "" Then

                    Dim StrJSSesVal As String = FnRtnColValue("evOMSplValue")
                    ' The value is emitted unchanged as a startup block keyed "CBOTaskType", so it
                    ' must carry its own script tags. Only one block per key is rendered per
                    ' response.
                    RegisterStartupScript("CBOTaskType", StrJSSesVal)
                End If
                ' Puts keyboard focus back on the dropdown once the postback has rendered.
                SetFocus("CBOTaskType")

            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

#Region "Functions"

#Region " Intialize Entity Variable "

        ''' <summary>
        ''' Builds the entity variable array that is handed to the business layer. Each slot is a
        ''' Collection holding the value under the key "INNERTEXT" and the variable name under the
        ''' key "NAME". Values come from the session, from positions in the pipe-delimited hidden
        ''' query-string field, or from literals. Failures are rethrown to the caller.
        ''' </summary>
        Private Sub procInitEntVar()

            Try
                ' ReDim without Preserve discards any earlier contents. A bound of 23 gives
                ' indices 0 to 23, which is 24 slots, so adding a variable means raising this
                ' bound.
                ReDim ColnEntVar(23)
                ' evUsrId
                ColnEntVar(0) = New Collection
                ' In Collection.Add the second argument is the key. A missing session entry stores
                ' Nothing as the value rather than failing.
                ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
                ColnEntVar(0).Add("evUsrId", "NAME")

                ' evJobRole
                ColnEntVar(1) = New Collection
                ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
                ColnEntVar(1).Add("evJobRole", "NAME")

                ' evLogDt
                ColnEntVar(2) = New Collection
                ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
                ColnEntVar(2).Add("evLogDt", "NAME")

                ' evLogTime
                ColnEntVar(3) = New Collection
                ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
                ColnEntVar(3).Add("evLogTime", "NAME")

                'evMnuId
                ColnEntVar(4) = New Collection
                ' Position 1 of HdnPageQryStrVal is the menu id. ProcBtnUp builds the field in the
                ' order MId|ScrId|MenuPath|AccessRights, so positions 2 and 4 used below are the
                ' screen id and the access rights.
                ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
                ColnEntVar(4).Add("evMnuId", "NAME")

                'evScrId
                ColnEntVar(5) = New Collection
                ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
                ColnEntVar(5).Add("evScrId", "NAME")

                'evOprtnTag
                ColnEntVar(6) = New Collection
                ' The operation tag starts as the literal "Z". Record status, task name and the
                ' modified fields start empty and are filled in later.
                ColnEntVar(6).Add("Z", "INNERTEXT")
                ColnEntVar(6).Add("evOprtnTag", "NAME")

                'evRecStatus
                ColnEntVar(7) = New Collection
                ColnEntVar(7).Add("", "INNERTEXT")
                ColnEntVar(7).Add("evRecStatus", "NAME")

                ' evTaskName
                ColnEntVar(8) = New Collection
                ColnEntVar(8).Add("", "INNERTEXT")
                ColnEntVar(8).Add("evTaskName", "NAME")

                ' evBrId
                ColnEntVar(9) = New Collection
                ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
                ColnEntVar(9).Add("evBrId", "NAME")

                ' evBrName
                ColnEntVar(10) = New Collection
                ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
                ColnEntVar(10).Add("evBrName", "NAME")

                ' evBusnsDt
                ColnEntVar(11) = New Collection
                ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
                ColnEntVar(11).Add("evBusnsDt", "NAME")

                ' evBrCyId
                ColnEntVar(12) = New Collection
                ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
                ColnEntVar(12).Add("evBrCyId", "NAME")

                ' evBrDefLangId
                ColnEntVar(13) = New Collection
                ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
                ColnEntVar(13).Add("evBrDefLangId", "NAME")
                'evAccessRights
                ColnEntVar(14) = New Collection
                ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
                ColnEntVar(14).Add("evAccessRights", "NAME")

                'evDateTime
                ColnEntVar(15) = New Collection
                ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
                ColnEntVar(15).Add("evDateTime", "NAME")

                'evUsrBrwLang
                ColnEntVar(16) = New Collection
                ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
                ColnEntVar(16).Add("evUsrBrwLang", "NAME")

                'evGenUniqueID
                ColnEntVar(17) = New Collection
                ' The session id is used as the unique id, so every request within one session
                ' gets the same value.
                ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
                ColnEntVar(17).Add("evGenUniqueID", "NAME")

                'evOMSplValue
                ColnEntVar(18) = New Collection
                ColnEntVar(18).Add("", "INNERTEXT")
                ColnEntVar(18).Add("evOMSplValue", "NAME")

                'evOMSessionValue
                ColnEntVar(19) = New Collection
                ColnEntVar(19).Add("", "INNERTEXT")
                ColnEntVar(19).Add("evOMSessionValue", "NAME")

                'evCmpName
                ColnEntVar(20) = New Collection
                ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
                ColnEntVar(20).Add("evCmpName", "NAME")

                'evRecModifiedStatus
                ColnEntVar(21) = New Collection
                ColnEntVar(21).Add("", "INNERTEXT")
                ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

                'evModifiedBy
                ColnEntVar(22) = New Collection
                ColnEntVar(22).Add("", "INNERTEXT")
                ColnEntVar(22).Add("evModifiedBy", "NAME")

                'evModifiedDate
                ColnEntVar(23) = New Collection
                ColnEntVar(23).Add("", "INNERTEXT")
                ColnEntVar(23).Add("evModifiedDate", "NAME")

            Catch ex As Exception
                Throw
            End Try

        End Sub

#End Region

#Region " Procedure for Up Menu"

        ''' <summary>
        ''' Builds the link for the "up" navigation. The lookup key is the screen id, the user id
        ''' and the current time of day joined together. The first row of the first table supplies
        ''' the target menu's ids, path, rights, link and menu type. A table with no rows makes
        ''' Rows(0) throw, and the Catch rethrows that error.
        ''' </summary>
        Private Sub ProcBtnUp()

            Dim StrLinkUp As String
            Dim StrLinkUpMenu As String
            Dim dsMenu As DataSet
            Dim StrOnClick As String
            Dim strMnuType As String
            Dim strHidValues As String
            Try
                'Call Order Scrty to get topmenu details
                dsMenu = New DataSet
                dsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                If dsMenu.Tables.Count > 0 Then
                    With dsMenu.Tables(0).Rows(0)
                        ' Keeps the page's own query-string value so that it can be restored after
                        ' the target's values have been borrowed.
                        strHidValues = HdnPageQryStrVal.Value
                        ' Temporarily rewrites the hidden field in the target's layout, so
                        ' FnRetPageHdnVal can read the target's parts by position. For example,
                        ' MId=M01, ScrId=S05, MenuPath=Tasks, AccessRights=RW gives
                        ' "M01|S05|Tasks|RW", and position 4 is then "RW".
                        HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                        StrLinkUpMenu = FnChkDBNull(.Item("link"), "String").Trim

                        strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                        ' A menu of type "M" uses its link as is. Any other type gets ACR, MID,
                        ' SCR and MPT appended, taken from positions 4, 1, 2 and 3 of the borrowed
                        ' value.
                        If strMnuType = "M" Then
                            StrLinkUp = StrLinkUpMenu
                        Else
                            StrLinkUp = StrLinkUpMenu + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                        End If
                        ' Restores the original value so the rest of the page still sees this
                        ' screen's ids, not the target's.
                        HdnPageQryStrVal.Value = strHidValues
                    End With
                    ' The client function FnLinkUp receives the link inside a single-quoted
                    ' JavaScript string.
                    StrOnClick = "<SCRIPT language='javascript'>FnLinkUp('" & StrLinkUp & "')</SCRIPT>"
                    RegisterStartupScript("UpMenu", StrOnClick)
                End If

            Catch ex As Exception
                Throw
            End Try

        End Sub

#End Region

#Region " Procedure for Close Menu"

        ''' <summary>
        ''' Mirrors ProcBtnUp but asks FnGetTopMenuDetl for the top menu instead. It also navigates
        ''' through FnLinkUp, under its own script key "CloseMenu", so it does not collide with
        ''' "UpMenu".
        ''' </summary>
        Private Sub ProcBtnClose()

            Dim StrLinkClose As String
            Dim StrLinkCloseMenu As String
            Dim dsMenu As DataSet
            Dim StrOnClick As String
            Dim strMnuType As String
            Dim StrHidVal As String
            Try
                'Call Order Scrty to get topmenu details
                dsMenu = New DataSet
                dsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                If dsMenu.Tables.Count > 0 Then
                    With dsMenu.Tables(0).Rows(0)
                        ' Saves the page's own hidden value before the top menu's values
                        ' temporarily replace it, and puts it back after the link is built.
                        StrHidVal = HdnPageQryStrVal.Value
                        HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                        HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                        StrLinkCloseMenu = FnChkDBNull(.Item("link"), "String").Trim

                        strMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                        If strMnuType = "M" Then
                            StrLinkClose = StrLinkCloseMenu
                        Else
                            StrLinkClose = StrLinkCloseMenu + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                        End If
                        HdnPageQryStrVal.Value = StrHidVal
                    End With
                    StrOnClick = "<SCRIPT language='javascript'>FnLinkUp('" & StrLinkClose & "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", StrOnClick)
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region

#Region " Procedure Handles Session Variables "

        ''' <summary>
        ''' Stores ColnEntVar in the session under "&lt;screen id&gt;EntColl". Keying by screen lets
        ''' several screens keep separate entity arrays within one session. Both branches leave the
        ''' same entry in place.
        ''' </summary>
        Private Sub AsgnEntColintoStorage()

            Dim StrSesnName As String
            Dim StrScrId As String

            Try
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                StrSesnName = StrScrId & "EntColl"

                'Check to see whether the session entry Exists
                If Session(StrSesnName) Is Nothing Then
                    Session.Add(StrSesnName, ColnEntVar)
                Else
                    Session(StrSesnName) = ColnEntVar
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Counterpart of AsgnEntColintoStorage, so the entity array survives postbacks. When there
        ''' is no stored entry, it falls back to building a fresh array with procInitEntVar.
        ''' </summary>
        Private Sub GetEntColFrmStorage()

            Dim StrStorName As String
            Dim StrScrId As String

            Try
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                StrStorName = StrScrId & "EntColl"

                'Check to see whether the session entry Exists
                If Not Session(StrStorName) Is Nothing Then
                    ColnEntVar = Session(StrStorName)
                Else
                    'Intialize Entity Variable
                    procInitEntVar()
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

        'To handle the session variable for dsflds
        Private Sub AsgnDsfldsintoSession()

            ' Stores dsFlds under "<screen id>Dsflds", using the same per-screen keying as the
            ' entity array.
            Dim StrDsName As String
            Dim StrScrId As String

            Try
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                StrDsName = StrScrId & "Dsflds"

                'Check to see whether the session entry Exists
                If Session(StrDsName) Is Nothing Then
                    Session.Add(StrDsName, dsFlds)
                Else
                    Session(StrDsName) = dsFlds
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Reads dsFlds back from the session. Unlike GetEntColFrmStorage there is no fallback, so
        ''' when the entry is missing dsFlds keeps whatever value it already had.
        ''' </summary>
        Private Sub GetDsfldsFrmSession()

            Dim StrDsName As String
            Dim StrScrId As String

            Try
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                StrDsName = StrScrId & "Dsflds"

                'Check to see whether the session entry Exists
                If Not Session(StrDsName) Is Nothing Then
                    dsFlds = Session(StrDsName)
                End If

            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the display language and refreshes the header date labels. The browser language
        ''' wins whenever it is present in the session. Otherwise the branch default language is
        ''' used.
        ''' </summary>
        Private Sub ProcRefreshSessions()
            Try
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = (Session("evUsrBrwLang"))
                Else
                    strlang = (Session("evBrDefLangId"))
                End If

                'Get the Branch Date and assign to business date hidden variable
                tdBusDt.InnerText = Session("evBusnsDt")
                ' Now.Date is turned into text using the current culture, so the date format shown
                ' follows the server thread's culture.
                sbDatePnl.InnerText = Now.Date
                ' Resets the record-modified indicator on each refresh.
                FnRecModifyStatus(False)
            Catch ex As Exception
                Throw
            End Try
        End Sub

#End Region

#Region " Assign Entity Values "
        ''' <summary>
        ''' Copies the menu and screen ids from the hidden query-string field into their own hidden
        ''' fields, and fills the header labels from the session. Missing session values are
        ''' concatenated as empty text, so the bank label can show just "-".
        ''' </summary>
        Private Sub ProcAsgnEntValues()

            Try
                'Intialize entity values
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
                LBLCmpName.Text = Session("evCmpName")

                'Get the Product Description
                tdPrdDesc.InnerText = Session("evPrdDesc")

                'set the User Id and Role in the page
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

            Catch ex As Exception
                Throw
            End Try

        End Sub
#End Region

#Region " Handles the Draft Action "

        ''' <summary>
        ''' Saves a draft through FnSaveValues, where "-1" means success. On failure the message in
        ''' ToolTxt is shown and the method returns. On success the data is reloaded, both field
        ''' groups are flagged for clearing, the error text is reset to "-1", and the message page
        ''' is shown with "N".
        ''' </summary>
        Private Sub ProcDraftAction()
            Try
                Dim strOpsatus As Object

                strOpsatus = FnSaveValues()
                If strOpsatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If
                'Following call is to re-initialise the entity variable
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region " Handles the Get History Action "
        ''' <summary>
        ''' Loads a history record. On success the fields are kept rather than cleared, the non-key
        ''' fields are shown with the arguments (False, True), and the buttons are enabled.
        ''' </summary>
        Private Sub ProcGetHistoryAction()

            Try
                Dim strOpsatus As Object

                strOpsatus = FnGetHistoryValues()
                If strOpsatus <> "-1" Then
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

#Region " Handles the Get Draft Action "

        ''' <summary>
        ''' Loads a saved draft. It follows the same steps as ProcGetHistoryAction except that
        ''' FnShowNonKeyFlds gets True as its first argument.
        ''' </summary>
        Private Sub ProcGetDraftAction()
            Try
                Dim strOpsatus As Object
                strOpsatus = FnGetDraftValues()
                If strOpsatus <> "-1" Then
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

#Region " Handles the Get Unauthorised "

        ''' <summary>
        ''' Loads an unauthorised record. On success the non-key fields are shown with (False,
        ''' False), and the key and sub-key controls are disabled so the record's keys cannot be
        ''' edited. Buttons stay enabled so that action buttons remain usable.
        ''' </summary>
        Private Sub ProcGetUnauthorised()

            Try
                Dim strOpsatus As Object

                strOpsatus = FnGetUnauthorised()
                If strOpsatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)

                'As the sub key tabs resides within keytab the enablekeyctls
                'will take care of making them disabled too
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            Catch
                Throw
            End Try

        End Sub

#End Region

#Region " Handles the Approval Action "

        ''' <summary>
        ''' Approval follows ProcDraftAction step for step, using the same FnSaveValues call and the
        ''' same clearing. Whatever separates approval from a draft save is not decided in this
        ''' method.
        ''' </summary>
        Private Sub ProcApprovalAction()

            Dim strOpsatus As Object

            Try
                strOpsatus = FnSaveValues()
                If strOpsatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                'Following call is to re-initialise the entity variable
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region " Handles the Reject Action "

        ''' <summary>
        ''' Reject uses the same save, reload and clear sequence as approval and draft. On success
        ''' both field groups are cleared and the "N" message page is shown.
        ''' </summary>
        Private Sub ProcRejectAction()
            Dim strOpsatus As Object
            Try
                strOpsatus = FnSaveValues()
                If strOpsatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                'Following call is to re-initialise the entity variable
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try

        End Sub

#End Region

#Region " Handles the Confirm Action "

        ''' <summary>
        ''' Confirm shares the identical save, reload and clear sequence. Any failure other than a
        ''' "-1" result is shown from ToolTxt, and exceptions are rethrown to the caller.
        ''' </summary>
        Private Sub ProcConfirmAction()

            Dim strOpsatus As Object

            Try
                strOpsatus = FnSaveValues()
                If strOpsatus <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                Else
                    FnRetriveFromDs()
                End If

                'Following call is to re-initialise the entity variable
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            Catch
                Throw
            End Try
        End Sub

#End Region

#End Region

    End Class
End Namespace
