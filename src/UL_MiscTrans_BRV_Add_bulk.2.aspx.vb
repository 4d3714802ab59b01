Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.Style
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Math
Imports System.Web.Mail
Imports System.Security.Cryptography
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

#Region "ProcessEntryMsgSurvarData"

    ''' <summary>
    ''' This Private Procedure is used to initilize the Entry Msg colleton
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub procInitEntVar()
        ' Fills the entry-message collection ColnEntVar that GetEntColFrmStorage falls back to and
        ' AsgnEntColintoStorage saves per screen. Each slot is its own Collection holding two
        ' keyed items: the value under "INNERTEXT" and the field name under "NAME". Values come
        ' from Session, from parts of HdnPageQryStrVal, or from fixed literals. Any exception is
        ' rethrown to the caller unchanged.
        Try
            ' ReDim with upper bound 23 gives 24 slots, numbered 0 to 23, and discards any earlier
            ' contents. Adding a slot means raising this bound as well as adding the matching New
            ' Collection block.
            ReDim ColnEntVar(23)
            '' Page process Info
            ColnEntVar(0) = New Collection
            ' A Session value that was never set goes in as Nothing, not an empty string. The same
            ' holds for every other Session-sourced slot below.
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
            ' Part 1 of the pipe-separated hidden field is used as the menu id. ProcBtnUp builds
            ' that field as MId|ScrId|MenuPath|AccessRights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts as the literal "Z". Slots 7, 8, 18, 19 and 21 to 23 start
            ' as empty strings for later code to fill.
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
            ' Access rights come from part 4 of the hidden field, the same part ProcBtnUp sends as
            ' ACR.
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The ASP.NET session ID fills the evGenUniqueID slot, so the value is shared by every
            ' request in the same session.
            ColnEntVar(17).Add(Me.Session.SessionID, "INNERTEXT")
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

#Region "NavigateMenuUpDownLink"
    ''' <summary>
    ''' This Procedure is used to fetch the parent menu details
    ''' </summary>
    ''' <Created>15-Mar-2008</Created> 
    Private Sub ProcBtnUp()
        Try
            Dim dsParentMenuDetl As New DataSet
            Dim StrLnkRet, StrPgLnk, StrMenuType, StrScript, StrTempVar As String
            Dim drwNavig As DataRow


            ' The first argument joins the screen id, the user id and the current time-of-day
            ' string, so its value differs on each call. The menu id, user and job role select the
            ' parent menu.
            dsParentMenuDetl = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' No navigation script is registered when the returned DataSet has no tables.
            If dsParentMenuDetl.Tables.Count > 0 Then
                drwNavig = dsParentMenuDetl.Tables(0).Rows(0)
                ' The hidden field is overwritten here so that FnRetPageHdnVal reads the parent
                ' menu's parts when the link is built. It is put back a few lines below, so the
                ' current page keeps its own menu context.
                StrTempVar = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drwNavig("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("AccessRights"), "String").Trim
                StrLnkRet = FnChkDBNull(drwNavig("link"), "String").Trim
                StrMenuType = FnChkDBNull(drwNavig("MnuType"), "String").Trim
                ' A menu-type row ("M") links directly. Any other type gets ACR, MID, SCR and MPT
                ' query parameters taken from parts 4, 1, 2 and 3 of the temporary hidden value.
                If StrMenuType = "M" Then
                    StrPgLnk = StrLnkRet
                Else
                    StrPgLnk = StrLnkRet & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                ' The saved value must be restored before returning, or later reads of parts 1 to
                ' 4 on this page would return the parent menu's ids.
                HdnPageQryStrVal.Value = StrTempVar
                drwNavig = Nothing
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrPgLnk + "')</SCRIPT>"
                ' The startup script is registered under the key "UpMenu". ASP.NET ignores a
                ' second registration with the same key in one request.
                RegisterStartupScript("UpMenu", StrScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to fetch the top parent menu details
    ''' </summary>
    ''' <Created>15-Mar-2008</Created> 
    Private Sub ProcBtnClose()
        Try
            Dim dsParentMenuDetl As New DataSet
            Dim StrLnkRet, StrPgLnk, StrMenuType, StrScript, StrTempVar As String
            Dim drwNavig As DataRow


            ' Works the same way as ProcBtnUp but asks FnGetTopMenuDetl for the top-level menu
            ' instead of the immediate parent.
            dsParentMenuDetl = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsParentMenuDetl.Tables.Count > 0 Then
                drwNavig = dsParentMenuDetl.Tables(0).Rows(0)
                ' The hidden field is swapped in the same way as in ProcBtnUp so the link carries
                ' the top menu's ids, then restored afterwards.
                StrTempVar = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drwNavig("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drwNavig("AccessRights"), "String").Trim
                StrLnkRet = FnChkDBNull(drwNavig("link"), "String").Trim
                StrMenuType = FnChkDBNull(drwNavig("MnuType"), "String").Trim
                If StrMenuType = "M" Then
                    StrPgLnk = StrLnkRet
                Else
                    StrPgLnk = StrLnkRet & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If

                HdnPageQryStrVal.Value = StrTempVar
                drwNavig = Nothing
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrPgLnk + "')</SCRIPT>"
                ' It uses its own key, "CloseMenu", so it does not clash with the "UpMenu" script
                ' if both run in one request.
                RegisterStartupScript("CloseMenu", StrScript)
            End If


        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "AsgnEntColintoStorage"


    ''' <summary>
    ''' This Procedure is used save the EntColnEntVar to Session
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub AsgnEntColintoStorage()
        Try
            ' The session key is the screen id plus "EntColl". Each screen therefore keeps its own
            ' entry collection within one user session.
            Dim Str As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches end with ColnEntVar stored under the key. The collection array is
            ' stored by reference, so later changes to ColnEntVar in this request are visible
            ' through Session as well.
            If Session(Str + "EntColl") Is Nothing Then
                Session.Add(Str + "EntColl", ColnEntVar)
            Else
                Session(Str + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used get the EntCol var from Session
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub GetEntColFrmStorage()
        Try
            ' The screen id must be read from the same hidden-field part that
            ' AsgnEntColintoStorage used, or the lookup misses.
            Dim Str As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(Str + "EntColl") Is Nothing Then
                ColnEntVar = Session(Str + "EntColl")
            Else
                ' When nothing is stored yet, the collection is rebuilt from current Session
                ' values. Fields filled on earlier requests, such as the status and modified-by
                ' slots, start empty again.
                Call procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub


#End Region

#Region "AsgnDsfldsintoSession"


    ''' <summary>
    ''' This Procedure is used save the DyanmicDs  to Session ddsFlds
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub AsgnDsfldsintoSession()
        Try
            ' The key is the screen id plus "Dsflds", which mirrors the per-screen keying of the
            ' entry collection.
            Dim Str As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(Str + "Dsflds") Is Nothing Then
                Session.Add(Str + "Dsflds", dsFlds)
            Else
                Session(Str + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used get the DynamicDs from Session
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub GetDsfldsFrmSession()
        Try
            Dim Str As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Unlike GetEntColFrmStorage, this has no fallback. If nothing is stored, dsFlds keeps
            ' whatever value it already had.
            If Not Session(Str + "Dsflds") Is Nothing Then
                dsFlds = Session(Str + "Dsflds")
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Refresh or Load Procedures to assign values"


    ''' <summary>
    ''' This Procedure is used to refresh the session variables - Name,Branch Code, User Code, Business Date
    ''' </summary> 
    ''' <Created>15-Mar-2008</Created> 
    Private Sub ProcRefreshSessions()
        Try
            '' Using the User Brwoser Language if available else use Branch Language
            If Not IsNothing(Session("evUsrBrwLang")) Then
                ' The browser language wins whenever the session holds it. The branch default
                ' language is used only when it is missing.
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' This shows the web server's current date, which can differ from the business date
            ' shown just above.
            sbDatePnl.InnerText = Now.Date
            Call FnRecModifyStatus(False)
            ' StrScrType is Nothing when the SCRTYP query parameter is absent.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to assign the values from the session/collection variable to page controls
    ''' </summary>
    ''' <Created>15-Mar-2008</Created> 
    Private Sub ProcAsgnEntValues()
        Try

            '' Start of - Page Friendly Name Display

            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Parts 1 to 3 of the hidden field give the menu id, the screen id and the displayed
            ' menu path.
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)


            ' Bank and branch names are joined with a hyphen. The user panel shows the user id
            ' followed by the job role in brackets, for example "U1[R2]".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"


            '' End of - Page Friendly Name Display

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "ProcessButtons"

    ''' <summary>
    ''' This Procedure is used to call the function that performs the draft action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcDraftAction()
        Try
            ' StrRetVal has no declared type. FnSaveValues signals success with "-1", and any
            ' other value means failure.
            Dim StrRetVal
            StrRetVal = FnSaveValues()
            If StrRetVal <> "-1" Then
                ' On failure the trimmed ToolTxt text is shown with False and the handler stops.
                ' No fields are reloaded or cleared.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            ' The current ToolTxt value is prepended to HdnDynTlBrChange with a "#" separator, so
            ' the field builds up a history. For example, "B" then "A" gives "A#B#" when it starts
            ' empty.
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ' Both clear flags are set after a successful draft save, so key and non-key fields
            ' are flagged for clearing.
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            ' HdnErrMsgTxt is set to "-1" just before the success message is shown with code "F".
            FnShowMsgPage("F", True)


        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' This Procedure is used to call the function that performs the version no's transaction history fecthing action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcGetHistoryAction()
        Try

            ' This follows the same "-1" success pattern as ProcDraftAction but keeps the fetched
            ' values on screen, since both clear flags are False.
            Dim StrRetVal
            StrRetVal = FnGetHistoryValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            ' The three fetch handlers differ only in the flags passed to FnShowNonKeyFlds and the
            ' enable calls. History passes (False, True) and moves focus to txtGetIt.
            Call FnShowNonKeyFlds(False, True)
            Call FnEnableBtnCtls(True)
            Call SetFocus("txtGetIt")


        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' This Procedure is used to call the function that performs the rejected /acknowledged transaction fecthing action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcGetDraftAction()
        Try

            Dim StrRetVal
            StrRetVal = FnGetDraftValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            ' Draft fetch passes (True, True) and leaves focus where it is.
            Call FnShowNonKeyFlds(True, True)
            Call FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to call the function that performs the unauthorised tranaction fecthing action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcGetUnauthorised()
        Try

            Dim StrRetVal
            StrRetVal = FnGetUnauthorised()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            ' Unauthorised fetch passes (False, False) and also passes False to both key-control
            ' enable calls. It is the only fetch handler that calls them.
            Call FnShowNonKeyFlds(False, False)
            Call FnEnableKeyCtls(False)
            Call FnEnableSubKeyCtls(False)
            Call FnEnableBtnCtls(True)
            Call SetFocus("txtGetIt")


        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' This Procedure is used to call the function that performs the verification or approval action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcApprovalAction()
        Try
            ' Approval, reject and confirm all save through FnSaveValues. They differ in the
            ' message code passed to FnShowMsgPage and, for confirm, the extra message step.
            Dim StrRetVal
            StrRetVal = FnSaveValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            ' Approval success is reported with code "AP".
            FnShowMsgPage("AP", True)


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to call the function that performs the rejecdion of transaction action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcRejectAction()
        Try
            Dim StrRetVal
            StrRetVal = FnSaveValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            ' Reject success is reported with code "R".
            FnShowMsgPage("R", True)
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' This Procedure is used to call the function that performs the update or confirmation of transaction action
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcConfirmAction()
        Try

            Dim StrRetVal
            Dim objArrString() As String
            StrRetVal = FnSaveValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            ' FnLSASMSG was earlier on the ObjColMgr, now in OManager.

            objArrString = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            ' FnLSASMSG returns a string array. A first element of "NO" means no reference number
            ' is added. Otherwise element 0 is the reference and element 1 is the text to tag in
            ' StrRtnErrMsg.
            If objArrString(0) <> "NO" Then
                Dim Str As String = objArrString(1).ToString
                ' Replace tags every occurrence of element 1. For example, with StrRtnErrMsg
                ' "Saved 55" and the array ("9001","55"), the result is "Saved 55 - LS AS
                ' Reference No :9001".
                StrRtnErrMsg = StrRtnErrMsg.Replace(Str, Str + " - LS AS Reference No :" + objArrString(0).ToString)
            End If

            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            ' The confirm message uses code "CN" and is shown after the reference number has been
            ' merged into StrRtnErrMsg.
            FnShowMsgPage("CN", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to call the function that performs the execute action
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrRetVal
            ' Unlike the save handlers, execute does not reload from dsFlds, update
            ' HdnDynTlBrChange or set the clear flags. It only reports success with code "E".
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

    ''' <summary>
    ''' This Procesdure is used to perform the print option for the report - it can be a pdf/excel/word format
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcPrintAction()
        Try
            Dim StrRetVal
            StrRetVal = FnPrintValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            ' The report URL comes from the first row of the TBLCONTROLDEF table in dsFlds. That
            ' table must have at least one row when printing succeeds.
            Dim rowReportName As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ProcGenerateRpt(rowReportName("URL"))
            rowReportName = Nothing
            ' Printing shows no success message. It only generates the report and moves focus to
            ' the first control.
            FnFocusToFirstCtl()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure is used to call the function that performs the deletion process
    ''' </summary>
    ''' <Changed>15-Mar-2008</Changed>
    Private Sub ProcDeleteAction()
        Try

            Dim StrRetVal
            ' Delete reloads from dsFlds and updates the toolbar history like the save handlers.
            ' It leaves the ClrKeyFlds and ClrNonKeyFlds view-state flags unchanged.
            StrRetVal = FnDeleteValues()
            If StrRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            Call FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            HdnErrMsgTxt.Value = "-1"
            ' Delete success is reported with code "D".
            FnShowMsgPage("D", True)


        Catch
            Throw
        End Try

    End Sub

#End Region

End Class
End Namespace
