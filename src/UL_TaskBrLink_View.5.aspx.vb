#Region " Imports "

Imports System.Web.UI
Imports System.Web.UI.WebControls



Imports TTSelector
Imports TTDataAccess
Imports OM_FAS
Imports System.Web

Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW.TTErrorHandler

Imports WELNONO
#End Region


Namespace WELNONO
Partial Public Class UL_TaskBrLink_View
    Inherits System.Web.UI.Page

#Region " Private Methods "
    ''' <summary>
    ''' Code-behind for a task and branch link screen: it handles a frequency button postback, keeps
    ''' per-screen state in Session, sends the browser to the parent or top menu, and runs the
    ''' page-level save and fetch actions. Most routines read menu id, screen id, menu path and
    ''' access rights from the pipe-delimited HdnPageQryStrVal field through FnRetPageHdnVal at
    ''' positions 1 to 4. The screen id is the Session key prefix for both the ColnEntVar collection
    ''' array and the dsFlds dataset, so the same screen finds its earlier state on each postback.
    ''' Action routines branch on whether their Fn call returns "-1", and Page_Unload drops the
    ''' page's references when the request ends.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Releases every page-level reference at unload so nothing from this request stays
            ' reachable through the page instance; state that must survive is kept in Session or
            ' ViewState.
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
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
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch objExp As Exception
            ' A failure during teardown is published, turned into a localized message using
            ' strlang, and stored in Session for the shared error page before redirecting there.
            ExceptionManager.Publish(objExp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objExp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
#Region " Button Events "
    ''' <summary>
    ''' Two outcomes depend on what FnUIEventRtnFuncs returns for this control and event: a message
    ''' path that reloads the task group, or the "-1" path that refreshes values and may run a
    ''' script supplied through the entity collection.
    ''' </summary>
    Private Sub BTNFrequency_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNFrequency.ServerClick
        Try
            ' The onclick handler is added on the server, so it only appears on the button as
            ' rendered after this postback.
            BTNFrequency.Attributes.Add("onclick", "fnOnProcessStart();")
            Dim objInt As Object
            ' The result is held as Object and compared to the string "-1" under late binding, so
            ' numeric and string returns both work.
            objInt = Me.FnUIEventRtnFuncs("BTNFrequency", "ServerClick")
            If objInt <> "-1" Then
                ' Records the event source as "True#" plus the control name so later code in the
                ' request can tell the postback came from this button.
                ViewState("IsFromEvent") = "True#BTNFrequency"
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' Reloads the task group into the shared dsFlds dataset after the message has been
                ' shown.
                FnGetOMTaskGroup(dsFlds)
            Else
                ' Reloads the field values first so FnAssgnSessValFrmOM works from current data
                ' before evOMSplValue is read.
                Me.FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' evOMSplValue is entry 18 of ColnEntVar, blank after procInitEntVar, so a script
                ' is registered only when earlier processing filled it in.
                If Not (FnRtnColValue("evOMSplValue") = "") Then
                    Dim OMScript As String
                    OMScript = FnRtnColValue("evOMSplValue")
                    Me.RegisterStartupScript("BTNFrequency", OMScript)
                End If
                ' Focus goes back to the button so the user can click it again.
                Me.SetFocus("BTNFrequency")
            End If
        Catch objExp As Exception
            ExceptionManager.Publish(objExp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objExp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try


    End Sub
#End Region

#Region " Procedure Implementations "
    ''' <summary>
    ''' Builds the entity variable array: each slot is a Collection holding a value under key
    ''' "INNERTEXT" and the variable name under key "NAME", and FnRtnColValue looks values up by
    ''' that name.
    ''' </summary>
    Private Sub procInitEntVar()
        Try


            ' ReDim 23 gives 24 slots (0 to 23), matching the numbered blocks below; a new entry
            ' needs the upper bound raised as well.
            ReDim ColnEntVar(23)

            '0
            ColnEntVar(0) = New Collection
            ' Session values are read as they stand, so a missing session key stores Nothing as
            ' the INNERTEXT item.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
            '1
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")
            '2
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")
            '3
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")
            '4
            ColnEntVar(4) = New Collection
            ' Menu id, screen id and access rights come from positions 1, 2 and 4 of
            ' HdnPageQryStrVal, the same layout ProcBtnUp builds.
            ColnEntVar(4).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            '5
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            '6
            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z"; the blank slots below hold values filled in later
            ' during processing.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            '7
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")
            '8
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")
            '9
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")
            '10
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")
            '11
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")
            '12
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")
            '13
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")
            '14
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            '15
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            '16
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            '17
            ColnEntVar(17) = New Collection
            ' The ASP.NET session id gives each browser session its own unique-id value.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            '18
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            '19
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
            '20
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")
            '21
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            '22
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")
            '23 
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch
            ' Throw rethrows the original exception unchanged, so the calling event handler's
            ' catch block does the publishing and redirect.
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the parent menu entry for the current screen and emits client script that calls
    ''' FnLinkUp with the target link.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim DsUpmn As New DataSet
            ' The first argument joins the screen id, user id and current time of day, so it
            ' differs on each call; menu id, user id and job role pick the entry.
            DsUpmn = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Only the table count is checked; a returned table with no rows makes Rows(0) throw,
            ' and the exception is rethrown to the caller.
            If DsUpmn.Tables.Count > 0 Then
                Dim DrUpmn As DataRow
                DrUpmn = DsUpmn.Tables(0).Rows(0)
                Dim strtempPath As String
                ' The current field value is saved because the next lines overwrite it
                ' temporarily.
                strtempPath = HdnPageQryStrVal.Value

                ' The menu row is written in the same "MId|ScrId|MenuPath|AccessRights" layout so
                ' FnRetPageHdnVal can pull its fields by position while the link is built.
                HdnPageQryStrVal.Value = FnChkDBNull(DrUpmn("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("MenuPath"), "String").Trim + "|"

                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("AccessRights"), "String").Trim
                Dim mlink As String
                Dim menutype As String
                Dim TempMenuStr As String
                mlink = FnChkDBNull(DrUpmn("link"), "String").Trim
                menutype = FnChkDBNull(DrUpmn("MnuType"), "String").Trim
                ' Menu-type entries ("M") use the stored link unchanged; any other type gets the
                ' menu context appended as a query string.
                If menutype = "M" Then
                    TempMenuStr = mlink

                Else
                    ' With MId 10, ScrId 20, MenuPath "A>B", AccessRights "RW" and link "x.aspx",
                    ' the result is "x.aspx?ACR=RW&MID=10&SCR=20&MPT=A>B".
                    TempMenuStr = mlink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)

                End If

                ' The original value is restored so later reads on this page see the current
                ' screen's context again, not the parent menu's.
                HdnPageQryStrVal.Value = strtempPath
                DrUpmn = Nothing

                Dim strCStext As String
                ' The link is placed inside single quotes in the script call.
                strCStext = "<SCRIPT language='javascript'>FnLinkUp('" & TempMenuStr & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strCStext)


            End If
        Catch objExp As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcBtnUp, but the row comes from the top-menu lookup, so closing returns to
    ''' the top of the menu.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim DsMn As New DataSet
            DsMn = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If DsMn.Tables.Count > 0 Then
                Dim DrUpmn As DataRow
                DrUpmn = DsMn.Tables(0).Rows(0)
                Dim strtempPath As String
                strtempPath = HdnPageQryStrVal.Value

                HdnPageQryStrVal.Value = FnChkDBNull(DrUpmn("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("MenuPath"), "String").Trim + "|"

                HdnPageQryStrVal.Value += FnChkDBNull(DrUpmn("AccessRights"), "String").Trim
                Dim mlink As String
                Dim menutype As String
                Dim TempMenuStr As String
                mlink = FnChkDBNull(DrUpmn("link"), "String").Trim
                menutype = FnChkDBNull(DrUpmn("MnuType"), "String").Trim
                If menutype = "M" Then
                    TempMenuStr = mlink

                Else
                    TempMenuStr = mlink & "?ACR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)

                End If

                HdnPageQryStrVal.Value = strtempPath
                DrUpmn = Nothing

                Dim strCStext As String
                strCStext = "<SCRIPT language='javascript'>FnLinkUp('" & TempMenuStr & "')</SCRIPT>"
                ' A separate script key from "UpMenu" keeps the two registrations distinct.
                RegisterStartupScript("CloseMenu", strCStext)


            End If
        Catch objExp As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Saves ColnEntVar in Session under the screen id plus "EntColl"; for screen id "S01" the key
    ''' is "S01EntColl".
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try

            Dim strScrId As String
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            ' Both branches leave the array stored under the key; the first store uses Add and
            ' later ones replace the value.
            If Session(strScrId & "EntColl") Is Nothing Then
                Session.Add(strScrId & "EntColl", ColnEntVar)
            Else
                Session(strScrId & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores ColnEntVar from Session for this screen, or builds a fresh one when nothing is
    ''' stored yet.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Not Session(strScrId & "EntColl") Is Nothing Then
                ' The stored object is the array saved by AsgnEntColintoStorage, so it is cast
                ' back to Collection().
                ColnEntVar = CType(Session(strScrId & "EntColl"), Collection())
            Else
                ' With no stored collection, for example on a screen's first visit, defaults come
                ' from Session and HdnPageQryStrVal.
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves dsFlds under the screen id plus "Dsflds" so the dataset survives across postbacks for
    ''' this screen.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strScrId & "Dsflds") Is Nothing Then
                Session.Add(strScrId & "Dsflds", dsFlds)
            Else
                Session(strScrId & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads the saved dataset back into dsFlds for this screen.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String
            strScrId = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            ' When no dataset is stored, dsFlds keeps whatever value it already had.
            If Not Session(strScrId & "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strScrId & "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes per-request values from Session and resets the record-modified state through
    ''' FnRecModifyStatus(False).
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The user's browser language is used when set; otherwise the branch default language
            ' is used for messages.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The status panel shows the server's current date, while tdBusDt shows the business
            ' date held in Session.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the page header and hidden id fields from HdnPageQryStrVal and Session.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            Me.HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            Me.tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            ' Bank and branch names are joined with "-"; the user panel shows the user id followed
            ' by the job role in brackets.
            Me.tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            Me.LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Page level action button Events"

    ''' <summary>
    ''' Saves the record as a draft; a return other than "-1" is shown through FnShowMsgPage with
    ''' the ToolTxt text.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnSaveValues()
            ' The "-1" path reloads values, flags key and non-key fields for clearing, sets
            ' HdnErrMsgTxt to "-1", and shows the "N" message.
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                Me.FnRetriveFromDs()
                ' These ViewState flags carry the clear request to later code that reads them.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Me.FnShowMsgPage("N", True)
            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Loads history values; on "-1" the fields are kept rather than cleared, non-key fields are
    ''' shown with (False, True), and button controls are enabled.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnGetHistoryValues()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                Me.FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)


            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Like ProcGetHistoryAction, but calls FnGetDraftValues and passes (True, True) to
    ''' FnShowNonKeyFlds.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnGetDraftValues()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                Me.FnRetriveFromDs()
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
    ''' Loads unauthorised records; on "-1" it disables key and sub-key controls while leaving
    ''' button controls enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnGetUnauthorised()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                Me.FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                ' Key and sub-key inputs are disabled after the load, leaving the buttons as the
                ' controls enabled here.
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)


            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Approval goes through the same FnSaveValues call and post-save clearing as the draft action.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnSaveValues()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else


                Me.FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"
                Me.FnShowMsgPage("N", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rejection follows the same FnSaveValues path and field clearing as approval.
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnSaveValues()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else


                Me.FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Me.FnShowMsgPage("N", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Confirmation follows the same FnSaveValues path and field clearing as approval and
    ''' rejection.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim IntRetVal As Object
            IntRetVal = FnSaveValues()
            If IntRetVal <> "-1" Then
                Me.FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else


                Me.FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                Me.FnShowMsgPage("N", True)
            End If

        Catch
            Throw
        End Try
    End Sub


#End Region


End Class
End Namespace
