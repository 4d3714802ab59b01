Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports Microsoft.VisualBasic.DateAndTime
Imports System.DBNull
Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page
#Region "Procedures"
    ''' <summary>
    ''' Builds the 24-slot array ColnEntVar (indexes 0 to 23), each slot a Collection holding a
    ''' value under the key "INNERTEXT" and its variable name under the key "NAME".
    ''' GetEntColFrmStorage calls this when the session has no stored array for the current screen.
    ''' Callers read a slot by index or by the "NAME" entry, so the slot order set here must stay
    ''' stable.
    ''' </summary>
    Private Sub procInitEntVar()
        '***************************************************************
        'Purpose:Initialize enterprise variables
        '**************************************************************
        Try
            ' ReDim with an upper bound of 23 discards any earlier contents and makes room for
            ' exactly the 24 slots filled below; adding a slot means raising this bound.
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
            ' Slots 4, 5 and 14 come from positions 1, 2 and 4 of the pipe-separated hidden field.
            ' Those positions match the MId|ScrId|MenuPath|AccessRights layout that ProcBtnUp
            ' writes, so menu id, screen id and access rights are taken from the page rather than
            ' from Session.
            ColnEntVar(4).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")


            ' Unlike the session-backed slots, slot 6 starts with the fixed literal "Z".
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ' Slots 7, 8, 18, 19, 21, 22 and 23 start as empty strings. Only their "NAME" entries
            ' carry meaning at this point.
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
            ColnEntVar(14).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ' Slot 17 holds the ASP.NET session identifier itself rather than an item stored in
            ' Session.
            ColnEntVar(17) = New Collection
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
    ''' <summary>
    ''' Builds the URL of the menu one level up and registers a startup script that passes it to the
    ''' client function FnLinkUp. Nothing is emitted when FnGetUpMenuDetl returns no tables or no
    ''' rows.
    ''' </summary>
    Private Sub ProcBtnUp()
        '***************************************************************************************************
        'Purpose:Load the Up link ,to navigate to the next menu from the toolbar
        '*********************************************************************************************************
        Try
            Dim DSUPMenu As New DataSet
            Dim STRLink, strMenuType, StrFunMenuUrl, StrRedirectJs, strMid As String
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs on every call. The menu id, user and job role identify which parent menu
            ' to fetch.
            DSUPMenu = ObjOmMgr.FnGetUpMenuDetl((FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If DSUPMenu.Tables.Count > 0 AndAlso DSUPMenu.Tables(0).Rows.Count > 0 Then
                With DSUPMenu.Tables(0).Rows(0)
                    ' The hidden field is saved here and restored after the URL is built. The
                    ' target menu's values are written into it only temporarily, so
                    ' FnRetPageHdnVal can read them by position. Without the restore, this page
                    ' would go on using the parent menu's ids.
                    strMid = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    STRLink = FnChkDBNull(.Item("link"), "String").Trim
                    strMenuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    ' Menus of type "M" use their link unchanged. Any other type gets the query
                    ' string appended. For example, MId "10", ScrId "20", MenuPath "A>B",
                    ' AccessRights "RW" and link "X.aspx" give
                    ' "X.aspx?ACR=RW&MID=10&SCR=20&MPT=A>B".
                    If strMenuType = "M" Then
                        StrFunMenuUrl = STRLink
                    Else
                        StrFunMenuUrl = STRLink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = strMid
                End With
                StrRedirectJs = "<SCRIPT language='javascript'>FnLinkUp('" & StrFunMenuUrl & "')</SCRIPT>"
                ' The key "UpMenu" names the script block. A second registration under the same
                ' key in one request is ignored by RegisterStartupScript.
                RegisterStartupScript("UpMenu", StrRedirectJs)
            End If
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Same steps as ProcBtnUp, but the menu row comes from FnGetTopMenuDetl and the script is
    ''' registered under "CloseMenu". It also calls FnLinkUp, so both buttons share one client-side
    ''' navigation routine.
    ''' </summary>
    Private Sub ProcBtnClose()
        '***************************************************************************************************
        'Purpose:Load the close link ,to navigate to the Top menu from the toolbar 
        '****************************************************************************************************
        Try
            Dim DSUPMenu As New DataSet
            Dim STRLink, strMenuType, StrFunMenuUrl, StrRedirectJs, strMid As String
            DSUPMenu = ObjOmMgr.FnGetTopMenuDetl((FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If DSUPMenu.Tables.Count > 0 AndAlso DSUPMenu.Tables(0).Rows.Count > 0 Then
                With DSUPMenu.Tables(0).Rows(0)
                    ' The hidden field is saved, overwritten with the top menu's fields for URL
                    ' building, then restored below. The same rule applies as in ProcBtnUp.
                    strMid = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    STRLink = FnChkDBNull(.Item("link"), "String").Trim
                    strMenuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    If strMenuType = "M" Then
                        StrFunMenuUrl = STRLink
                    Else
                        StrFunMenuUrl = STRLink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = strMid
                End With
                StrRedirectJs = "<SCRIPT language='javascript'>FnLinkUp('" & StrFunMenuUrl & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrRedirectJs)
            End If
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl". Each screen therefore keeps
    ''' its own entry. For example, screen id "S01" uses the key "S01EntColl" and does not overwrite
    ''' another screen's array.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        '********************************************************************************
        'Purpose:To save the values in session state.
        '*********************************************************************************
        Try
            Dim strEntCollKey As String
            strEntCollKey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            ' Session.Add is used when the key is absent and the indexer when it exists. Both
            ' leave the key pointing at the current ColnEntVar.
            If Session(strEntCollKey + "EntColl") Is Nothing Then
                Session.Add(strEntCollKey + "EntColl", ColnEntVar)
            Else
                Session(strEntCollKey + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reads back the array saved by AsgnEntColintoStorage for the current screen id. When nothing
    ''' is stored yet, it builds a fresh array with procInitEntVar instead, so ColnEntVar is filled
    ''' after either branch.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        '********************************************************************************
        'Purpose:To get the values in session state.
        '********************************************************************************
        Try
            Dim strEntCollKey As String
            strEntCollKey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strEntCollKey + "EntColl") IsNot Nothing Then
                ColnEntVar = Session(strEntCollKey + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Stores dsFlds in Session under the screen id plus "Dsflds". This follows the same per-screen
    ''' keying as the enterprise-variable array.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        '********************************************************************************
        'Purpose:To save the values in session state.
        '*********************************************************************************
        Try
            Dim strDSFlds As String
            strDSFlds = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strDSFlds + "Dsflds") Is Nothing Then
                Session.Add(strDSFlds + "Dsflds", Me.dsFlds)
            Else
                Session(strDSFlds + "Dsflds") = Me.dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Restores dsFlds for the current screen. Unlike GetEntColFrmStorage, there is no fallback:
    ''' when the key is absent, dsFlds keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        '********************************************************************************
        'Purpose:To get the values in session state.
        '********************************************************************************
        Try
            Dim strDSFlds As String
            strDSFlds = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strDSFlds + "Dsflds") IsNot Nothing Then
                Me.dsFlds = Session(strDSFlds + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads per-request display values from Session and the query string. The browser language
    ''' takes priority, and the branch default language is used only when the session has no browser
    ''' language.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        '********************************************************************************
        'Purpose:To refresh the session state values
        '********************************************************************************
        Try
            If Not (IsNothing(Session("evUsrBrwLang"))) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            Me.tdBusDt.InnerText = Session("evBusnsDt")
            ' The status panel shows the server's current date. The business date comes from
            ' Session, so the two can differ.
            Me.sbDatePnl.InnerText = Now.Date
            Call FnRecModifyStatus(False)
            ' SCRTYP is read fresh from the query string on each call. It is Nothing when the
            ' parameter is absent.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies hidden-field positions 1 to 3 into the menu id, screen id and menu path controls. It
    ''' also fills the header labels from session values, with the user shown as "user[role]".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        '********************************************************************************
        'Purpose:To initilaise the app variable values
        '********************************************************************************
        Try
            Me.HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            Me.tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            Me.tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            Me.LBLCmpName.Text = Session("evCmpName")
            Me.tdPrdDesc.InnerText = Session("evPrdDesc")
            Me.sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves through FnSaveValues and treats the string "-1" as success. On any other result, the
    ''' text in ToolTxt is shown through FnShowMsgPage with False.
    ''' </summary>
    Private Sub ProcDraftAction()
        '***********************************************************************
        'Purpose:to call the draft action
        '***********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnSaveValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' On success, the controls are reloaded from the dataset, and the new tooltip text
                ' is put in front of the older ones with "#" as separator. For example, ToolTxt
                ' "Saved" and an old value "Old" give "Saved#Old".
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                ' Both clear flags are set so key and non-key fields are emptied after the save.
                ' HdnErrMsgTxt "-1" marks the outcome as success before message code "F" is shown.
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
    ''' Loads a record through FnGetHistoryValues. On success, fields are kept rather than cleared,
    ''' because both clear flags are False. Non-key fields are shown with the arguments (False,
    ''' True), buttons are enabled, and focus goes back to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        '*********************************************************************
        'Purpose:To call the Get record action history tables
        '**********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnGetHistoryValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                'Add the old Tool tip the latest and show the tool tip
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                Me.SetFocus("txtGetIt") 'For setting the focus after Get
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Matches ProcGetHistoryAction except for three points: the record comes from
    ''' FnGetDraftValues, non-key fields are shown with (True, True), and focus is not moved.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        '**********************************************************************
        'Purpose:To call the Get record action draft tables
        '*********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnGetDraftValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                'Add the old Tool tip the latest and show the tool tip
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record through FnGetUnauthorised and keeps the fields. It differs from the other Get
    ''' actions in passing (False, False) to FnShowNonKeyFlds and in disabling both key and sub-key
    ''' controls, while still enabling the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        '**********************************************************************
        'Purpose:To call the Get record action unauthorized tables
        '*********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnGetUnauthorised()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()


                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                Me.SetFocus("txtGetIt") 'For setting the focus after Get
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval goes through the same FnSaveValues call as draft, reject and confirm. On success it
    ''' differs only in showing message code "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        '**********************************************************************
        'Purpose:To call the approval action
        '*********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnSaveValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                'Add the old Tool tip the latest and show the tool tip
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Reject follows the draft success path, but shows message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        '**********************************************************************
        'Purpose:To call the Reject action
        '*********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnSaveValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                'Add the old Tool tip the latest and show the tool tip
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Confirm first saves through FnSaveValues. Only after a "-1" result does it call FnLSASMSG
    ''' and then refresh the controls, so a failed save never reaches that call.
    ''' </summary>
    Private Sub ProcConfirmAction()
        '**********************************************************************
        'Purpose:To call the confirm action
        'Connected to the LSAS Service for the reference No
        '**********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnSaveValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                'To insert the LSAS transaction
                '20100709-0050-016617-00 - LSAS Reference No
                Dim sRetContent() As String
                Dim msgValue As String

                ' The XML passed to FnLSASMSG is built from ColnEntVar, dsFlds and StrErrMsg.
                ' blnAllowOverride is passed alongside it. The reply is a string array whose first
                ' element is "NO" when no reference is returned.
                sRetContent = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                ' When a reference is returned, every occurrence of the second element inside
                ' StrRtnErrMsg gets the reference appended. For example, {"REF1", "Saved"} turns
                ' "Saved ok" into "Saved - LS AS Reference No :REF1 ok". If the second element is
                ' not found, the message stays unchanged.
                If sRetContent(0) <> ("NO") Then
                    msgValue = (sRetContent(1).ToString)
                    StrRtnErrMsg = StrRtnErrMsg.Replace(msgValue, msgValue & " - LS AS Reference No :" & sRetContent(0).ToString)
                End If

                FnRetriveFromDs()
                'Add the old Tool tip the latest and show the tool tip
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
    ''' Execute reports only the outcome. On success it does not reload controls, update the tooltip
    ''' chain or set the clear flags; it just marks success and shows message code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        '********************************************************************
        'Purpose:to call the Execute action 
        '********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnExecuteValues()
            If objRetVal <> "-1" Then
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
    ''' On success, the report address is taken from the "URL" column of the first row of the
    ''' TBLCONTROLDEF table in dsFlds. If that table or row is missing, the resulting exception is
    ''' rethrown.
    ''' </summary>
    Private Sub ProcPrintAction()
        '********************************************************************
        'Purpose:to call the print action 
        '********************************************************************
        Try
            Dim objRetVal As Object
            Dim dr As DataRow
            objRetVal = FnPrintValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                dr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ' ProcGenerateRpt receives the URL as a string. Afterwards focus moves to the
                ' first control, and no success message page is shown for printing.
                Call ProcGenerateRpt(CStr(dr("URL")))
                dr = Nothing
                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Delete reloads the controls and extends the tooltip chain like a save. It leaves the
    ''' ClrKeyFlds and ClrNonKeyFlds flags untouched, then shows message code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        '********************************************************************
        'Purpose:to call the delete action 
        '********************************************************************
        Try
            Dim objRetVal As Object
            objRetVal = FnDeleteValues()
            If objRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnDynTlBrChange.Value = ToolTxt.Value & "#" & Me.HdnDynTlBrChange.Value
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
