#Region "Namespaces"
Imports System.Data.SqlClient
Imports TTSelector.TTSelectors
Imports TTDateWeb.TTDateWebControl
Imports System.Web.UI.WebControlS
Imports WELNONOFRW.WelnoNoFrw
Imports WELNONO.OM_MainPage
Imports WELNONOFRW.FWFrameworkClass

#End Region

Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page

#Region "Data Declarations"
#End Region

#Region "Controls"
#End Region

#Region "Procedures"

#Region "Procedures-InitEntVar"
    ''' <summary>
    ''' Builds the 24-slot entity array, indices 0 to 23. Each slot is a Collection holding a value
    ''' under key "INNERTEXT" and the variable's name under key "NAME". Most values come from
    ''' Session. Slots 4, 5 and 14 are read by position from the hidden query-string field. Several
    ''' slots start empty.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ' Positions 1, 2 and 4 of HdnPageQryStrVal are used for menu id, screen id and access
            ' rights. This is the same order in which ProcBtnUp writes MId, ScrId, MenuPath and
            ' AccessRights into that field.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id fills the unique-id slot, so every request in the same
            ' browser session gets the same value.
            ColnEntVar(17).Add(Session.SessionID(), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch
            ' Bare Throw rethrows the original exception with its stack trace, so the caller sees
            ' where the failure happened. Every Catch in this class does the same.
            Throw
        End Try
    End Sub
#End Region

#Region "Procedures-ProcBtnUp"
    ''' <summary>
    ''' Asks ObjOmMgr for the menu one level up. If a row comes back, it registers a startup script
    ''' that sends the browser to that menu's link. If the result set is empty, nothing is
    ''' registered and the page stays where it is.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim ds As New DataSet
        Dim StrMnuMnr As String
        Dim strPath As String
        Dim TempPath As String
        Dim TmpMnuType As String
        Dim StrScript As String
        Dim sPageQryStrVal1 As String
        Try
            ds = New DataSet
            ' The first argument joins screen id, user id and the current time of day, so it
            ' differs on each call. The remaining arguments are menu id, user id and job role.
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                With ds.Tables(0).Rows(0)
                    ' We get the table
                    sPageQryStrVal1 = HdnPageQryStrVal.Value
                    ' Writes the fields in the order MId, ScrId, MenuPath, AccessRights, so that
                    ' FnRetPageHdnVal positions 1 to 4 return them. FnChkDBNull with "String" is
                    ' applied to each column before Trim.
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim

                    strPath = FnChkDBNull(.Item("link"), "String").Trim
                    TmpMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    ' A menu of type "M" is linked to as is. Any other type gets ACR, MID, SCR and
                    ' MPT appended. For example, link "a.aspx" with rights "RW", MId "12", ScrId
                    ' "S5" and path "GL" gives "a.aspx?ACR=RW&MID=12&SCR=S5&MPT=GL".
                    If TmpMnuType = "M" Then
                        TempPath = strPath
                    Else
                        TempPath = strPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = sPageQryStrVal1
                End With
                ' TempPath is placed inside a single-quoted JavaScript string passed to the client
                ' function FnLinkUp.
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + TempPath + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", StrScript)
            Else
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedures-ProcBtnClose"
    ''' <summary>
    ''' Mirrors ProcBtnUp, but asks for the top menu through FnGetTopMenuDetl. It registers its
    ''' script under the key "CloseMenu", so it does not collide with the "UpMenu" script on the
    ''' same response.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim Ds As New DataSet
        Dim StrMnuMnr As String
        Dim strPath As String
        Dim TempPath As String
        Dim TmpMnuType As String
        Dim StrScript As String
        Dim sPageQryStrVal1 As String
        Try
            Ds = New DataSet
            Ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If Ds.Tables.Count > 0 AndAlso Ds.Tables(0).Rows.Count > 0 Then
                With Ds.Tables(0).Rows(0)
                    ' We get the table
                    sPageQryStrVal1 = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim

                    strPath = FnChkDBNull(.Item("link"), "String").Trim
                    TmpMnuType = FnChkDBNull(.Item("MnuType"), "String").Trim

                    If TmpMnuType = "M" Then
                        TempPath = strPath
                    Else
                        TempPath = strPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = sPageQryStrVal1
                End With
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + TempPath + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrScript)
            Else
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedures-AsgnEntColintoStorage"
    ''' <summary>
    ''' Stores the entity array in Session under the screen id plus "EntColl". Because the key
    ''' includes the screen id, each screen keeps its own copy. What is stored is the array object
    ''' itself, so GetEntColFrmStorage reads back whatever this call last stored.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim EntColName As String
        Try
            EntColName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(EntColName + "EntColl") Is Nothing Then
                Session.Add(EntColName + "EntColl", ColnEntVar)
            Else
                Session(EntColName + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-GetEntColFrmStorage"
    ''' <summary>
    ''' Reads the entity array back from Session. If nothing is stored for this screen, it rebuilds
    ''' the array with procInitEntVar instead. The CType requires that the stored object is a
    ''' Collection array, and fails otherwise.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim EntColName As String
        Try
            EntColName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(EntColName + "EntColl") IsNot Nothing Then
                ColnEntVar = CType(Session(EntColName + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-AsgnDsfldsintoSession"
    ''' <summary>
    ''' Keeps dsFlds in Session under the screen id plus "Dsflds", following the same per-screen
    ''' pattern as the entity array.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim DsflsName As String
        Try
            DsflsName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(DsflsName + "Dsflds") Is Nothing Then
                Session.Add(DsflsName + "Dsflds", dsFlds)
            Else
                Session(DsflsName + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedures-GetDsfldsFrmSession"
    ''' <summary>
    ''' Unlike GetEntColFrmStorage, this has no fallback. When the Session entry is absent, dsFlds
    ''' is left as it was. Later code such as ProcPrintAction that reads its tables then depends on
    ''' dsFlds having been filled some other way.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim DsflsName As String
        Try
            DsflsName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If (Session(DsflsName + "Dsflds") IsNot Nothing) Then
                dsFlds = Session(DsflsName + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcRefreshSessions"
    ''' <summary>
    ''' Picks the working language, preferring the user's browser language and falling back to the
    ''' branch default only when the former is Nothing. It also refreshes the business-date and
    ''' today's-date panels and calls FnRecModifyStatus with False.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            ' Shows the web server's current date, which can differ from the business date shown
            ' just above.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try

    End Sub

#End Region

#Region "Procedures-ProcAsgnEntValues"
    ''' <summary>
    ''' Copies the menu id and screen id into their own hidden fields and fills the header labels.
    ''' With the &amp; operator a Nothing session value becomes an empty string, so a missing bank
    ''' name still renders as "-" followed by the branch name.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcDraftAction"
    ''' <summary>
    ''' In this and the following action handlers, a result equal to "-1" is the success branch. Any
    ''' other result shows the text of ToolTxt through FnShowMsgPage with False. Draft, approval,
    ''' reject and confirm all save through FnSaveValues and differ only in the message code they
    ''' pass.
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim Result As Object
        Try
            Result = FnSaveValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Each success prepends ToolTxt and "#" to HdnDynTlBrChange. For example, ToolTxt
                ' "A" with an existing value "B" gives "A#B", and a second success with "C" gives
                ' "C#A#B".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Setting both ViewState flags to True marks key and non-key fields for clearing
                ' after a completed save.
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

#Region "Procedures-ProcGetHistoryAction"
    ''' <summary>
    ''' Loads history values. On success both clear flags are False, so the loaded fields stay on
    ''' screen. FnShowNonKeyFlds is called with (False, True), and focus moves to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim Result As Object
        Try

            Result = FnGetHistoryValues()
            If Result <> "-1" Then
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

#Region "Procedures-ProcGetDraftAction"
    ''' <summary>
    ''' Differs from ProcGetHistoryAction in that it passes (True, True) to FnShowNonKeyFlds and
    ''' does not move the focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim Result As Object
        Try
            Result = FnGetDraftValues()
            If Result <> "-1" Then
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

#Region "Procedures-ProcGetUnauthorised"
    ''' <summary>
    ''' On success this also disables the key and sub-key controls with False. The loaded record's
    ''' keys therefore cannot be edited, while the button controls stay enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim Result As Object
        Try
            Result = FnGetUnauthorised()
            If Result <> "-1" Then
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

#Region "Procedures-ProcApprovalAction"
    Private Sub ProcApprovalAction()
        Dim Result As Object
        Try
            Result = FnSaveValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' "AP" is the only difference from ProcDraftAction, which passes "F".
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcRejectAction"
    Private Sub ProcRejectAction()
        Dim Result As Object
        Try
            Result = FnSaveValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' Same flow as approval, but passes message code "R".
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcConfirmAction"
    Private Sub ProcConfirmAction()
        Dim Result As Object
        Try
            Result = FnSaveValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                ' Same flow as approval, but passes message code "CN".
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcExecuteAction"
    ''' <summary>
    ''' After a successful execute only the error field and message are set. It does not call
    ''' FnRetriveFromDs, change the toolbar field or touch the ViewState clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim Result As Object
        Try
            Result = FnExecuteValues()
            If Result <> "-1" Then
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

#Region "Procedures-ProcPrintAction"
    ''' <summary>
    ''' On success this needs dsFlds to contain a TBLCONTROLDEF table with at least one row. The URL
    ''' column of the first row is passed to ProcGenerateRpt. A missing table or an empty table
    ''' raises an exception, which the Catch rethrows.
    ''' </summary>
    Private Sub ProcPrintAction()
        Dim Result As Object
        Dim drow As DataRow
        Try
            Result = FnPrintValues()
            If Result <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                drow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drow.Item("URL"))
                drow = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedures-ProcDeleteAction"
    ''' <summary>
    ''' Like the save actions, but it never sets the ClrKeyFlds or ClrNonKeyFlds flags, so those
    ''' keep whatever values an earlier action left in ViewState. On success it shows message code
    ''' "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim Result As Object
        Try
            Result = FnDeleteValues()
            If Result <> "-1" Then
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

#End Region

End Class
End Namespace
