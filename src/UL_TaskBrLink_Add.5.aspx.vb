#Region "Imports" '
Imports System
Imports System.Data
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTErrorHandler.TTException


#End Region

Namespace WELNONO

Partial Class UL_TaskBrLink_Add
    Inherits System.Web.UI.Page

#Region "Global Variables & User Defined Functions"

    ''' <summary>
    ''' Drives an add screen through a few shared members: an entry-variable array (ColnEntVar), a
    ''' field dataset (dsFlds), and a pipe-delimited hidden field whose positions 1 to 4 hold menu
    ''' id, screen id, menu path and access rights. Entry variables are seeded from session values
    ''' and that hidden field, then stored in and read back from Session under a key built from the
    ''' screen id, so they survive postbacks. The frequency button and each predefined action call a
    ''' back-end function, continue normal processing when it returns "-1" and show the message page
    ''' for any other result. Menu navigation builds a target URL from a menu row and emits a client
    ''' script, and unload releases the members, sending any failure to the shared error page.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            'destroy all the global variables and dispose all the user defined objects
            'here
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
            'Nullify all the objects of the class declared at the form level
        Catch Ex As Exception
            ' The same failure pattern is used in the button handler: publish the exception, store
            ' a message built by GetErrMsg in Session("TTErrMsg"), then redirect to the common
            ' error page.
            ExceptionManager.Publish(Ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, Ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region
#Region "Control Event and USer defined methods"

#Region "Control Events"

    ' Declare Control Events here 

    Private Sub BTNFrequency_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNFrequency.ServerClick
        '******************************************************************
        'Purpose:To trigger the EvOMLostFocus function from the back end
        '
        '******************************************************************
        Try

            ' The attribute is added while the postback is being handled, so it is part of the
            ' button's markup rendered back to the browser and applies to later clicks, not to the
            ' click now being processed.
            BTNFrequency.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim Ret_value As Object
            ' The button name and event name are passed as strings, and the returned Object is
            ' compared with the string "-1" below. Any other value leaves normal processing.
            Ret_value = FnUIEventRtnFuncs("BTNFrequency", "ServerClick")
            ' A result other than "-1" records the event source in view state as
            ' "True#BTNFrequency" and shows the message page with the text held in ToolTxt.
            ' FnGetOMTaskGroup then gets dsFlds, and Exit Sub skips the refresh branch.
            If Not Ret_value = ("-1") Then
                ViewState("IsFromEvent") = "True#BTNFrequency"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                ' On the "-1" path the controls are refilled from the dataset, and session values
                ' returned by the back end are applied before the special value is checked.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' The value named evOMSplValue starts empty in procInitEntVar (slot 18). A
                ' non-empty value is registered as a startup script, keyed by the button name, so
                ' it runs when the page loads in the browser.
                If Not FnRtnColValue("evOMSplValue") = ("") Then
                    Dim strScript As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("BTNFrequency", strScript)
                End If
                ' Focus goes back to the button only on the "-1" path. The message-page path exits
                ' before reaching this line.
                SetFocus("BTNFrequency")
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "User Defined Functions"

    ''' <summary>
    ''' Builds the entry-variable array from scratch. Each slot is a Collection with two keyed
    ''' items: "INNERTEXT" holds the value and "NAME" holds the variable name, for example slot 0
    ''' pairs Session("evUsrId") with "evUsrId". GetEntColFrmStorage calls this only when nothing is
    ''' stored for the screen.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim with upper bound 23 gives 24 slots, indices 0 to 23. Adding a variable means
            ' raising this bound and filling the new index.
            ReDim ColnEntVar(23)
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
            ' Menu id (position 1) and screen id (position 2) come from the hidden query-string
            ' field, not from Session, so they follow the screen that posted the page.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z", while the status, task name and modification fields
            ' below start as empty strings.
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
            ' Access rights come from position 4 of the same hidden field that ProcBtnUp and
            ' ProcBtnClose rebuild as MId|ScrId|MenuPath|AccessRights.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is stored under the name evGenUniqueID, so the value is
            ' shared by every request in the same session.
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
        Catch ex As Exception
            ' Throw with no argument rethrows the same exception with its stack trace, leaving
            ' handling to the caller. Every helper and action below uses this pattern.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Finds the menu one level up and sends the browser there through the client function
    ''' FnLinkUp. Nothing is emitted when the result has no tables.
    ''' </summary>
    Private Sub ProcBtnUp()
        '******************************************************************
        'Purpose:Applicable only for menu screens.Do not remove
        'Inputs: None
        'Return: None
        '******************************************************************
        Try
            Dim dsgetmenu As DataSet
            Dim dtMnuRow As DataRow
            Dim strUrl As String
            dsgetmenu = New DataSet
            ' The first argument joins screen id, user id and the current time of day into one
            ' string, so it differs on each call. Menu id, user id and job role follow it.
            dsgetmenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                                                 Session("evUsrId") + _
                                                 Now.TimeOfDay.ToString(), _
                                                 FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                 Session("evUsrId"), Session("evJobRole"))
            ' Only the table count is checked. A first table with no rows makes Rows(0) throw, and
            ' the Catch rethrows that exception.
            If dsgetmenu.Tables.Count > 0 Then
                dtMnuRow = dsgetmenu.Tables(0).Rows(0)
                Dim hidPageQryStrVal As String
                Dim strMnuType As String
                hidPageQryStrVal = HdnPageQryStrVal.Value
                ' The hidden field is overwritten with the target row's values in the same pipe
                ' order the page reads, so positions 1 to 4 now describe the target menu. The
                ' original value was saved just above.
                HdnPageQryStrVal.Value = FnChkDBNull(dtMnuRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("AccessRights"), "String").Trim()
                strUrl = FnChkDBNull(dtMnuRow("link"), "String").Trim()
                strMnuType = FnChkDBNull(dtMnuRow("MnuType"), "String").Trim()
                ' A menu-type row ("M") uses its link unchanged. Any other type gets the row's
                ' rights, menu id, screen id and path appended as ACR, MID, SCR and MPT query
                ' parameters.
                If strMnuType = "M" Then
                    strUrl = strUrl
                Else
                    ' For example, with MId "M10", ScrId "S20", MenuPath "Tasks", AccessRights
                    ' "RW" and link "Page.aspx", positions 4, 1, 2 and 3 give
                    ' "Page.aspx?ACR=RW&MID=M10&SCR=S20&MPT=Tasks".
                    strUrl = strUrl + "?ACR=" + _
                                 FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&" + _
                                 "MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&" + _
                                 "SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&" + _
                                 "MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' Restoring the saved value keeps this page's own menu and screen identity.
                ' Without this step, the session keys built from position 2 would point at the
                ' target screen for the rest of the request.
                HdnPageQryStrVal.Value = hidPageQryStrVal
                dtMnuRow = Nothing
                Dim lStrScript As String
                ' The URL is placed inside a quoted JavaScript argument. ASP.NET emits only the
                ' first script registered under a given key, here "UpMenu", on each render.
                lStrScript = "<SCRIPT language='javascript'>" + "FnLinkUp('" + strUrl + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", lStrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as ProcBtnUp, but asks FnGetTopMenuDetl for the top-level menu and
    ''' registers its script under a separate key.
    ''' </summary>
    Private Sub ProcBtnClose()
        '******************************************************************
        'Purpose:Applicable only for menu screens.Do not remove
        'Inputs: None
        'Return: None
        '******************************************************************
        Try
            Dim dsgetmenu As DataSet
            Dim dtMnuRow As DataRow
            Dim strUrl As String
            dsgetmenu = New DataSet
            ' The arguments are built exactly as in ProcBtnUp. Only the back-end method differs.
            dsgetmenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                                                  Session("evUsrId") + _
                                                  Now.TimeOfDay.ToString(), _
                                                  FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                                                  Session("evUsrId"), Session("evJobRole"))
            If dsgetmenu.Tables.Count > 0 Then
                dtMnuRow = dsgetmenu.Tables(0).Rows(0)
                Dim hidPageQryStrVal As String
                Dim strMnuType As String
                hidPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dtMnuRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dtMnuRow("AccessRights"), "String").Trim()
                strUrl = FnChkDBNull(dtMnuRow("link"), "String").Trim()
                strMnuType = FnChkDBNull(dtMnuRow("MnuType"), "String").Trim()
                If strMnuType = "M" Then
                    strUrl = strUrl
                Else
                    strUrl = strUrl + "?ACR=" + _
                            FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&" + _
                            "MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&" + _
                            "SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&" + _
                            "MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = hidPageQryStrVal
                dtMnuRow = Nothing
                Dim lStrScript As String
                lStrScript = "<SCRIPT language='javascript'>" + "FnLinkUp('" + strUrl + "')</SCRIPT>"
                ' "CloseMenu" and "UpMenu" are distinct keys, so each script can be emitted in the
                ' same response. Both call the same client function, FnLinkUp.
                RegisterStartupScript("CloseMenu", lStrScript)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves the entry-variable array in Session under the screen id plus "EntColl". For example,
    ''' screen id "S20" uses the key "S20EntColl", so screens sharing one session keep separate
    ''' arrays.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        '******************************************************************
        'Purpose:This function Assigns Collection of Entry Variables into storage.
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim lStrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches leave the array stored under the key. The first request adds the
            ' entry, and later requests replace it.
            If Session(lStrScrId & "EntColl") Is Nothing Then
                Session.Add(lStrScrId & "EntColl", ColnEntVar)
            Else
                Session(lStrScrId & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads back the array that AsgnEntColintoStorage saved. The key must be built from the same
    ''' hidden-field position 2, or the lookup misses and a fresh array is built.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        '******************************************************************
        'Purpose:This function gets Collection of Entry Variables from storage.
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim lStrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(lStrScrId & "EntColl") Is Nothing) Then
                ColnEntVar = Session(lStrScrId & "EntColl")
            Else
                ' When nothing is stored yet, for example on a screen's first request, the array
                ' is rebuilt from session and hidden-field values.
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores dsFlds per screen under the screen id plus "Dsflds", following the same
    ''' add-or-replace rule as the entry-variable array.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        '******************************************************************
        'Purpose:This function Assigns Dsflds into session.
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim lStrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(lStrScrId & "Dsflds") Is Nothing) Then
                Session.Add(lStrScrId & "Dsflds", dsFlds)
            Else
                Session(lStrScrId & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, there is no fallback here. When the session entry is missing,
    ''' dsFlds keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        '******************************************************************
        'Purpose:This function gets Dsflds from session.
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim lStrScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(lStrScrId & "Dsflds") Is Nothing) Then
                dsFlds = Session(lStrScrId & "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs on postback to reload the language, the date labels and the record-modified status from
    ''' current state.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        '******************************************************************
        'Purpose: To refresh various session once it is posted back
        'Inputs: None
        'Return: None
        '******************************************************************
        Try
            ' Refresh Language
            If Not IsNothing(Session("evUsrBrwLang")) Then
                ' The browser language wins when it is present in Session. Otherwise the branch
                ' default language is used.
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            ' Set Business Date
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Two dates are shown: the business date from Session and the web server's current
            ' calendar date, which can differ.
            sbDatePnl.InnerText = Now.Date
            'check whether the record has been modified or not
            FnRecModifyStatus(False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies the hidden-field menu id, screen id and menu path into their controls, and fills the
    ''' header and status labels from Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        '******************************************************************
        'Purpose:to set various entry variable value in client controls
        'Inputs: None
        'Return: None
        '******************************************************************
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            'Bank and Branch 
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            'Company Name
            LBLCmpName.Text = Session("evCmpName")
            ' A missing session value shows as empty text. In the lines using "&", Nothing becomes
            ' an empty string, so a missing bank name shows as "-" followed by the branch name.
            tdPrdDesc.InnerText = Session("evPrdDesc")
            'panel session
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Predefined Actions"

    ''' <summary>
    ''' Saves through FnSaveValues. On "-1" it refreshes the controls, sets both clear flags and
    ''' shows the message page in mode "N". Any other result shows the ToolTxt message instead.
    ''' </summary>
    Private Sub ProcDraftAction()
        '******************************************************************
        'Purpose:To Save Draft the record.
        'Inputs:                  
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnSaveValues()
            ' strRetValue is an Object, so this comparison with "-1" is resolved at run time.
            If (strRetValue <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' Both clear flags are set True after a save, while the Get actions below set them
                ' False so the values they fetched stay visible.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                ' HdnErrMsgTxt is set to "-1" before the message page is shown with True, the same
                ' value used as the continue result throughout this page.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values. On "-1" non-key fields are shown with arguments False, True and the
    ''' buttons are enabled.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        '******************************************************************
        'Purpose:To Get the History details of the record.
        'Inputs:                  
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnGetHistoryValues()
            If strRetValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' History, Draft and Unauthorised differ mainly in these arguments: History passes
                ' (False, True), Draft passes (True, True) and Unauthorised passes (False, False).
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads draft values. The flow matches ProcGetHistoryAction except that the first argument to
    ''' FnShowNonKeyFlds is True.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        '******************************************************************
        'Purpose:To Get the Draft details of the record.
        'Inputs:                  
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnGetDraftValues()
            If strRetValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads unauthorised values. It is the only Get action that also disables key and sub-key
    ''' controls, while still enabling the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        '******************************************************************
        'Purpose:To Get the Unauthorised details of the record.
        'Inputs:                  
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnGetUnauthorised()
            If strRetValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' The non-key fields are called with False, False, and key and sub-key controls
                ' are turned off before the buttons are turned on.
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The body is the same as ProcDraftAction: a save through FnSaveValues, with the same "-1"
    ''' handling, clear flags and message page.
    ''' </summary>
    Private Sub ProcApprovalAction()
        '******************************************************************
        'Purpose:Special fucntion.please don't delete
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnSaveValues()
            If (strRetValue <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcDraftAction and ProcApprovalAction. Nothing in this body tells a reject
    ''' apart from those actions.
    ''' </summary>
    Private Sub ProcRejectAction()
        '******************************************************************
        'Purpose:Special fucntion.please don't delete
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnSaveValues()
            If (strRetValue <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the other save-based actions. An edit here must be matched in ProcDraftAction,
    ''' ProcApprovalAction and ProcRejectAction to keep them consistent.
    ''' </summary>
    Private Sub ProcConfirmAction()
        '******************************************************************
        'Purpose:Special fucntion.please don't delete
        'Inputs: 
        'Return: None
        '******************************************************************
        Try
            Dim strRetValue As Object
            strRetValue = FnSaveValues()
            If (strRetValue <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#End Region

End Class
End Namespace
