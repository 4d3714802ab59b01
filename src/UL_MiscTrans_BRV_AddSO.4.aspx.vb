Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.EventArgs
Imports System.Web.HttpRequest
Imports System.Web.HttpResponse
Imports System.Object
Imports System.String
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.Web.HttpServerUtility
Imports System.IO
Imports System.Math
Imports System.Security.Cryptography
Imports TTUtils
Imports TTTracer
Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page
    Private Sub procInitEntVar()
        Try
            'global entity variable declaration containing information about session.
            ColnEntVar = New Collection(23) {}
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)
            ColnEntVar(4) = New Collection
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)
            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcBtnUp()
        Dim ds As DataSet
        Dim UpLinkPath, LnkVal, MnuType, LnkPath, FuncName As String
        Try
            ds = New DataSet
            ds = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                With ds.Tables(0).Rows(0)
                    'added for path
                    LnkVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim

                    UpLinkPath = FnChkDBNull(.Item("link"), "String").Trim
                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If MnuType = "M" Then
                        LnkPath = UpLinkPath
                    Else
                        LnkPath = UpLinkPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = LnkVal
                End With
                FuncName = "<SCRIPT language='javascript'>FnLinkUp('" + LnkPath + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", FuncName)
            End If
        Catch
            Throw
        Finally
        End Try
    End Sub

    Private Sub ProcBtnClose()
        Dim ds As DataSet
        Dim UpLinkPath, LnkVal, MnuType, LnkPath, FuncName As String
        Try
            ds = New DataSet
            ds = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                With ds.Tables(0).Rows(0)
                    'added for path
                    LnkVal = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim

                    UpLinkPath = FnChkDBNull(.Item("link"), "String").Trim
                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If MnuType = "M" Then
                        LnkPath = UpLinkPath
                    Else
                        LnkPath = UpLinkPath + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = LnkVal
                End With
                FuncName = "<SCRIPT language='javascript'>FnLinkUp('" + LnkPath + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", FuncName)
            End If
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Sub


    'en this function is used to add the entity colln storage along with the page query string
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strQryStr As String
            'en get the page query string
            strQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'en check whether entity colln storage is present.
            If Session(strQryStr & "EntColl") Is Nothing Then
                Session.Add(strQryStr & "EntColl", ColnEntVar)
            Else
                'en if present modify it accordingly.
                Session(strQryStr & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    'en this function is used to retrieve the entity colln storage information from the session.
    Private Sub GetEntColFrmStorage()
        Try
            'en get the page query string
            Dim strQryStr As String
            strQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'en check whether entity colln storage is present.
            If Not Session(strQryStr & "EntColl") Is Nothing Then
                ColnEntVar = Session(strQryStr & "EntColl")
            Else
                'en if colln is not present initialise new.
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    'en this function is used to add the dsflds storage along with the page query string
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strQryStr As String
            'en get the page query string
            strQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'en check whether dsflds storage is present.
            If Session(strQryStr & "Dsflds") Is Nothing Then
                Session.Add(strQryStr & "Dsflds", dsFlds)
            Else
                'en if present modify it accordingly.
                Session(strQryStr & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    'en this function is used to retrieve the dsflds storage information from the session.
    Private Sub GetDsfldsFrmSession()
        Try
            'en get the page query string
            Dim strQryStr As String
            strQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'en check whether dsflds storage is present.
            If Not Session(strQryStr & "Dsflds") Is Nothing Then
                dsFlds = Session(strQryStr & "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub
    'en this function is used to refresh the session information like language, busns date, sys date.
    Private Sub ProcRefreshSessions()
        Try
            'en refresh the session information if user changes the lang, busns dt, sys date.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            'en refresh the modified status info as no modification is done at this point.
            FnRecModifyStatus(False)
            'en this fn is used to retrive the screen type from html page and has to be included here.
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub
    'en this function is used to show the values of various hidden variables in the page.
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

    'en this function is called when page is in new mode and user performs draft action.
    Private Sub ProcDraftAction()
        Dim intRes
        Try
            'en first validate ent info and make it to store later.
            intRes = FnSaveValues()
            If intRes <> "-1" Then
                'en show error msg and stay in the page without making any change to current page mode.
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en show msg to the user and set page mode to new.
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("F", True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in new mode and user performs get history action.
    Private Sub ProcGetHistoryAction()
        Dim intRes
        Try
            'en first validate the key fld values.
            intRes = FnGetHistoryValues()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en set the page mode to get 
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            'en clear the non key fields and ent info storage if any in page.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)

            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in new mode and user performs get draft action.
    Private Sub ProcGetDraftAction()
        Dim intRes
        Try
            'en first validate the key fld values.
            intRes = FnGetDraftValues()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en set the page mode to get
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            'en clear the non key fields and ent info storage if any.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)

            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in new mode and user performs get unauthorised action.
    Private Sub ProcGetUnauthorised()
        Dim intRes
        Try
            'en first validate the key fld values.
            intRes = FnGetUnauthorised()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en set the page mode to useradd & enable the subkey fld values.
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            'en clear the non key fields and ent info storage if any.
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
    'en this function is called when page is in get with draft status and user performs approval action.
    Private Sub ProcApprovalAction()
        Dim intRes
        Try
            'en validate the non key information from the screen.
            intRes = FnSaveValues()
            'en validate & make the current changes to storage.
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en call the underlying rules to commit the changes to underlying tables and show msg and set each table rec status to allow further processing.
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            'en message to be called from db and shown to the user.
            FnShowMsgPage("AP", True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in get with draft status and user performs reject action.
    Private Sub ProcRejectAction()
        Dim intRes
        Try
            'en validate the non key information from the screen.
            intRes = FnSaveValues()
            'en validate & make the current changes to storage.
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en call the underlying rules to update the rec status in underlying tables and show msg and set each table rec status to allow further
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            'en message to be called from db and shown to the user.
            FnShowMsgPage("R", True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in get with accepted state and user performs confirm action.
    Private Sub ProcConfirmAction()
        Dim intRes As Object, strtemp() As String
        Dim StrLsErrString, strval As String
        Try
            'en validate the non key information from the screen.
            intRes = FnSaveValues()
            'en call the underlying rules to update the values into db along with rec status.
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If

            strtemp = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            If Not strtemp(0) = "NO" Then
                StrLsErrString = strtemp(1).ToString

                StrRtnErrMsg = StrRtnErrMsg.Replace(StrLsErrString, StrLsErrString + " - LS AS Reference No :" + strtemp(0).ToString)
            End If
            'en show msg & set the page mode to confirm.
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            'en message to be called from db and shown to the user.
            FnShowMsgPage("CN", True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in get with confirm state and user performs enter action.
    Private Sub ProcExecuteAction()
        Dim intRes
        Try
            'en call the underlying rules to process the values into db.
            intRes = FnExecuteValues()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("E", True)
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in get state & user performs print report action.
    Private Sub ProcPrintAction()
        Dim intRes
        Try
            'en call the rules common to all screens
            intRes = FnPrintValues()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            Dim DrowDef As DataRow

            DrowDef = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ProcGenerateRpt(DrowDef.Item("URL"))

            DrowDef = Nothing

            FnFocusToFirstCtl()
        Catch
            Throw
        End Try
    End Sub
    'en this function is called when page is in get or acceptd state & user performs delete action.
    Private Sub ProcDeleteAction()
        Dim intRes
        Try
            'en call the underlying rules to process the values into db.
            intRes = FnDeleteValues()
            'en check the result and create msgs
            If intRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            'en set the page mode to get
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            HdnErrMsgTxt.Value = "-1"
            'en message to be called from db and shown to the user.
            FnShowMsgPage("D", True)
        Catch
            Throw
        End Try
    End Sub
End Class
End Namespace
