Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports OM_FAS
Imports System.Data.SqlClient
Imports System.Math
Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page
    'Global Variables

#Region "Variable decleration - for Multilingual and generic Menu Display"
#End Region
#Region "Dynamic Toolbar & Branch Change Controls"
#End Region
    ''' <summary>
    ''' Fills ColnEntVar with 24 slots, indexes 0 through 23. Each slot is a two-item Collection:
    ''' the value under the key "INNERTEXT" and its field name under the key "NAME", so callers can
    ''' read either item by key instead of by position.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve throws away any earlier array, so every call rebuilds all 24
            ' slots from the current Session and hidden-field values.
            ReDim ColnEntVar(23)

            'User Id
            ColnEntVar(0) = New Collection
            ' Session values go in as they are, so a missing Session key puts Nothing into the
            ' INNERTEXT item.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            'Job Role
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            'Login Date
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            'Login Time
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            'MenuId
            ColnEntVar(4) = New Collection
            ' Menu ID, screen ID and access rights come from the pipe-joined HdnPageQryStrVal, so
            ' that hidden field must be filled before this runs.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            'ScreenID
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            'OperateTageId
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            'RecordStatus
            ColnEntVar(7) = New Collection
            ' Record status, task name and the later blank entries start as empty strings; only
            ' their NAME keys are fixed here.
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            'TaskName
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            'Branch Id
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            'Branch Name
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            'Business Date
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            'Currency Id
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            'Default Language
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            'Access Rights
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            'Date Time
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            'User Browser Language
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            'Generated Unique Id
            ColnEntVar(17) = New Collection
            ' The ASP.NET session ID fills the unique-id slot, so it stays the same for every page
            ' in one browser session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            'OM Spl Value
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            'OM Session Value
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            'Company Name
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            'RecAuthFlag
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            'Record Modified By
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            'Record Modified Date
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace, so the
            ' caller sees the original error.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the menu one level up and sends the browser there. It briefly overwrites
    ''' HdnPageQryStrVal with the returned row so FnRetPageHdnVal can read those fields to build the
    ''' link, then puts the page's own value back.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsFlds As New Data.DataSet
        Dim strLnkUrl As String
        Dim MnuType As String
        Dim LinkUrl As String
        Dim strScript As String
        Dim strPageQryStrVal As String
        Try
            ' The first argument joins the screen ID, the user ID and the current time of day.
            ' Menu ID, user and job role are passed on their own.
            dsFlds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Session("evUsrId"), Session("evJobRole"))
            ' Only the table count is checked. If the first table is empty, Rows(0) throws, and
            ' the catch passes that exception up.
            If dsFlds.Tables.Count > 0 Then
                With dsFlds.Tables(0).Rows(0)
                    ' Saves the page's own query-string value so it can be restored once the link
                    ' is built.
                    strPageQryStrVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    ' Builds the value in the order MId|ScrId|MenuPath|AccessRights, the same
                    ' layout FnRetPageHdnVal reads. For example, row values 12, S01, Loans, RW
                    ' give "12|S01|Loans|RW".
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    LinkUrl = FnChkDBNull(.Item("link"), "String").Trim
                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    ' A menu of type "M" uses its link as stored. Any other type gets ACR, MID,
                    ' SCR and MPT from the row, so the example row gives
                    ' link?ACR=RW&MID=12&SCR=S01&MPT=Loans.
                    If MnuType = "M" Then
                        strLnkUrl = LinkUrl
                    Else
                        strLnkUrl = LinkUrl & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
                    End If
                    ' Restores the page's own value so later reads of HdnPageQryStrVal still see
                    ' the current screen and not the target menu.
                    HdnPageQryStrVal.Value = strPageQryStrVal
                End With
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLnkUrl + "')</SCRIPT>"
                ' Registers a script that runs on page load and calls the client-side FnLinkUp
                ' with the link. The key "UpMenu" means only one such script is registered per
                ' page request.
                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch ex As Exception
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Works the same way as ProcBtnUp, but asks FnGetTopMenuDetl for the top menu. It registers
    ''' under the key "CloseMenu" and still calls FnLinkUp in the browser.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsFlds As New Data.DataSet
        Dim strLnkUrl As String
        Dim MnuType As String
        Dim LinkUrl As String
        Dim strScript As String
        Dim strPageQryStrVal As String
        Try
            dsFlds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId), Session("evUsrId"), Session("evJobRole"))
            If dsFlds.Tables.Count > 0 Then
                With dsFlds.Tables(0).Rows(0)
                    strPageQryStrVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    LinkUrl = FnChkDBNull(.Item("link"), "String").Trim
                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If MnuType = "M" Then
                        strLnkUrl = LinkUrl
                    Else
                        strLnkUrl = LinkUrl & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
                    End If
                    HdnPageQryStrVal.Value = strPageQryStrVal
                End With
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLnkUrl + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores the ColnEntVar array in Session under the screen ID plus "EntColl", so each screen
    ''' keeps its own set of entry values. GetEntColFrmStorage reads the same key back.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strStorageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)

            If Session(strStorageName & "EntColl") Is Nothing Then
                ' Session.Add when the key is absent, otherwise plain assignment; either way the
                ' key ends up pointing at the current array.
                Session.Add(strStorageName & "EntColl", ColnEntVar)
            Else
                Session.Item(strStorageName & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reloads ColnEntVar from this screen's Session slot. If nothing has been stored yet, it
    ''' builds a fresh set with procInitEntVar, so ColnEntVar is filled after either branch.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strStorageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)

            If Session(strStorageName & "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strStorageName & "EntColl")
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves the class-level dsFlds DataSet in Session under the screen ID plus "Dsflds", keyed the
    ''' same way as the entry collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strStorageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)

            If Session(strStorageName & "Dsflds") Is Nothing Then
                Session.Add(strStorageName & "Dsflds", dsFlds)
            Else
                Session.Item(strStorageName & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Restores dsFlds from this screen's Session slot. Unlike GetEntColFrmStorage, a missing slot
    ''' leaves dsFlds as it was; nothing is rebuilt.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strStorageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)

            If Session(strStorageName & "Dsflds") IsNot Nothing Then
                dsFlds = Session(strStorageName & "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcRefreshSessions()
        Try
            ' Only Nothing falls back to the branch default language. An empty string stored in
            ' evUsrBrwLang counts as set and is used as it is.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The panel shows the server's current date, while tdBusDt above shows the business
            ' date from Session; the two can differ.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            ' StrScrType is Nothing when the request has no SCRTYP query parameter.
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnEntValues() 'Assigns Session Values to Hidden Fields 
        Try
            'For Multilingual
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            ' Screen ID and menu ID come from the same pipe-joined hidden value that the storage
            ' methods use for their Session keys.
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
            ' Shows bank and branch joined with "-", for example "Bank-Main".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
#Region "Dynamic Toolbar Related"
    ''' <summary>
    ''' Saves the record as a draft. FnSaveValues returns "-1" on success. Any other result shows a
    ''' message for the current toolbar text with False; success reloads the fields, records the
    ''' action and shows the "F" message.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim ErrDesc As Object = FnSaveValues()
            ' ErrDesc is an Object, so this comparison with "-1" is late-bound. The same "-1"
            ' success check is used by every action handler below.
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Puts the latest toolbar action in front of the history with "#", so ToolTxt
                ' "SAVE" and an existing "EDIT" give "SAVE#EDIT".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' StateBag.Add updates the value if the key already exists. Setting both flags to
                ' True marks the key and non-key fields to be cleared after the save.
                ViewState.Add("ClrKeyFlds", True)
                ViewState.Add("ClrNonKeyFlds", True)
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a history record. The fields are kept, not cleared, the non-key fields are shown with
    ''' FnShowNonKeyFlds(False, True), the buttons are enabled, and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim ErrDesc As Object
            ErrDesc = FnGetHistoryValues()
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", False)
                ViewState.Add("ClrNonKeyFlds", False)
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a saved draft. It differs from the history path only in calling FnShowNonKeyFlds(True,
    ''' True) and in not moving the focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim ErrDesc As Object
            ErrDesc = FnGetDraftValues()
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", False)
                ViewState.Add("ClrNonKeyFlds", False)
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads an unauthorised record for review. It turns off both key and sub-key controls so the
    ''' record's identity can't be changed, and leaves only the buttons enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim ErrDesc As Object
            ErrDesc = FnGetUnauthorised()
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", False)
                ViewState.Add("ClrNonKeyFlds", False)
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
    ''' <summary>
    ''' Follows the same save path as ProcDraftAction, but reports success with the "AP" message.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim ErrDesc As Object = FnSaveValues() 'Asgn Ds Ds vales to Storage and validate also
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", True)
                ViewState.Add("ClrNonKeyFlds", True)
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same save path as ProcDraftAction, but reports success with the "R" message.
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim ErrDesc As Object = FnSaveValues() 'Asgn Ds Ds vales to Storage and validate also
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", True)
                ViewState.Add("ClrNonKeyFlds", True)
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same save path as ProcDraftAction, but reports success with the "CN" message.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim ErrDesc As Object = FnSaveValues() 'Asgn Ds Ds vales to Storage and validate also
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState.Add("ClrKeyFlds", True)
                ViewState.Add("ClrNonKeyFlds", True)
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success it only sets the error text to "-1" and shows the "E" message. It doesn't reload
    ''' fields, add to the toolbar history or set the clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim ErrDesc As Object
            ErrDesc = FnExecuteValues()
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success it reads the report URL from the first row of the TBLCONTROLDEF table in dsFlds.
    ''' This needs dsFlds to be loaded already, for example by GetDsfldsFrmSession.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim ErrDesc As Object
            ErrDesc = FnPrintValues()
            If Not ErrDesc = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' If the table is missing or empty, this line throws and the catch passes the
                ' error up, so no report is generated.
                Dim drSrc As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drSrc.Item("URL"))
                drSrc = Nothing
                ' Moves focus back to the first control after the report call, so the form is
                ' ready for the next entry.
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Follows the save pattern but doesn't set the ClrKeyFlds and ClrNonKeyFlds flags, so any
    ''' earlier values of those flags stay as they were before the "D" message is shown.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim ErrDesc As Object = FnDeleteValues() 'Delete Page Values
            If Not ErrDesc = "-1" Then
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
End Class
End Namespace
