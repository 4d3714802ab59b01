#Region "NameSpace"

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports System.Web.Security.AntiXss

Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
Imports WELNONOFRW.FRW.dBases
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.SecurityMn.Security
Imports WELNONO.ApplicationConvMn.ApplicationConv
Imports WELNONO.SessionMn.SessionMn
Imports WELNONO.OmniCommonMn.OmniCommonMn
Imports WELNONO.OmniMainPageMn
Imports WELNONO.FAS.OM
#End Region


Namespace WELNONO
Partial Public Class UL_BrTaskPrmLink_View
    Inherits System.Web.UI.Page

#Region "Declarations"

    '''Declaring the Objects
#Region " OBJECT DEFINITION FOR FRAME WORK AND DB LAYER "

#End Region

#End Region

#Region "Page Events"


    ''' <summary>
    ''' Releases the page-level objects and values when the page unloads; any exception here is
    ''' published, turned into a message stored in Session "TTErrMsg" and followed by a redirect to
    ''' the shared error page. Setting blnAllowOverride to Nothing resets that Boolean to False.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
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
        Catch Exp As Exception
            TTErrorHandler.ExceptionManager.Publish(Exp)
            Session.Item("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, Exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Customised Functions"

    ''' <summary>
    ''' Builds the 24-entry array (indexes 0 to 23) that the Get/Asgn storage methods keep in
    ''' Session. Each entry is a Collection holding the value under key "INNERTEXT" and the variable
    ''' name under key "NAME". Adding either key twice to the same Collection throws, and the Catch
    ''' rethrows to the caller.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards any array already in ColnEntVar, so every entry is
            ' rebuilt from scratch on each call.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session.Item("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session.Item("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session.Item("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session.Item("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)

            ColnEntVar(4) = New Collection
            ' Entries 4, 5 and 14 come from positions 1, 2 and 4 of the hidden query-string value,
            ' not from Session. ProcAsgnEntValues reads position 1 as the menu id and position 2
            ' as the screen id.
            ColnEntVar(4).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)

            ColnEntVar(6) = New Collection
            ' The operation tag is fixed to "Z" here. The record status, task name and the later
            ' modified-status, modified-by and modified-date entries start empty.
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session.Item("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session.Item("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session.Item("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session.Item("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session.Item("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session.Item("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session.Item("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)

            ColnEntVar(17) = New Collection
            ' Uses the ASP.NET session id, so this value stays the same for the whole user session
            ' rather than changing per request.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session.Item("evCmpName"), "INNERTEXT", Nothing, Nothing)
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
#Region "Page Menu Navigation Area"
    ''' <summary>
    ''' Finds the parent menu entry for the current screen and registers a startup script that calls
    ''' the client function FnLinkUp with the target URL. If no row is returned, no script is
    ''' registered and the page stays where it is.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim StrUpMenu As DataSet
        Dim StrPgURL, strUpScrId, strMnuType, strUpPageHdnValues As String
        Try
            StrUpMenu = New DataSet
            ' The first argument joins the screen id (position 2), the user id and the current
            ' time of day, for example "SCR01"+"U1"+"10:15:30.1234567", so it differs on every
            ' call.
            StrUpMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If StrUpMenu.Tables.Count > 0 AndAlso StrUpMenu.Tables(0).Rows.Count > 0 Then
                With StrUpMenu.Tables(0).Rows(0)
                    ' The hidden value is saved here and restored after the URL is built. In
                    ' between it is overwritten as "MId|ScrId|MenuPath|AccessRights" of the target
                    ' row so that the FnRetPageHdnVal reads below take the target's values. If
                    ' restoring is skipped, this page's own menu context is lost.
                    strUpPageHdnValues = Me.HdnPageQryStrVal.Value
                    Me.HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").ToString().Trim()
                    strUpScrId = FnChkDBNull(.Item("link"), "String").ToString().Trim()
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").ToString().Trim()
                    ' Menu type "M" uses the link as is. Any other type appends query parameters:
                    ' with link "X.aspx", AccessRights "RW", MId "10", ScrId "20" and MenuPath
                    ' "A>B", the URL becomes "X.aspx?ACR=RW&MID=10&SCR=20&MPT=A>B".
                    If strMnuType = "M" Then
                        StrPgURL = strUpScrId
                    Else
                        StrPgURL = strUpScrId + "?ACR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                    End If
                    Me.HdnPageQryStrVal.Value = strUpPageHdnValues
                End With
                Dim StrRelocate As String = "<SCRIPT language='javascript'>FnLinkUp('" + StrPgURL + "')</SCRIPT>"
                ' The script key "UpMenu" keeps this startup script to one registration per
                ' request. The close button uses a separate key.
                RegisterStartupScript("UpMenu", StrRelocate)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Works like ProcBtnUp but takes its target from FnGetTopMenuDetl and registers the script
    ''' under "CloseMenu". Both paths navigate through the same client function FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim StrTopMenu As DataSet
        Dim StrPgURL, strTopScrId, strMnuType, strTopPageHdnValues As String

        Try
            StrTopMenu = New DataSet
            StrTopMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If StrTopMenu.Tables.Count > 0 AndAlso StrTopMenu.Tables(0).Rows.Count > 0 Then
                With StrTopMenu.Tables(0).Rows(0)
                    strTopPageHdnValues = Me.HdnPageQryStrVal.Value
                    Me.HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").ToString().Trim() + "|"
                    Me.HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").ToString().Trim()
                    strTopScrId = FnChkDBNull(.Item("link"), "String").ToString().Trim()
                    strMnuType = FnChkDBNull(.Item("MnuType"), "String").ToString().Trim()
                    If strMnuType = "M" Then
                        StrPgURL = strTopScrId
                    Else
                        StrPgURL = strTopScrId + "?ACR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
                    End If
                    ' Restores this page's own hidden value, saved before the target row's fields
                    ' replaced it.
                    Me.HdnPageQryStrVal.Value = strTopPageHdnValues
                End With
                Dim StrRelocate As String = "<SCRIPT language='javascript'>FnLinkUp('" + StrPgURL + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrRelocate)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", for example "SCR01EntColl".
    ''' Pages with different screen ids therefore keep separate copies, while two windows on the
    ''' same screen share one.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strLokey As String

            strLokey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session.Item(strLokey + "EntColl") Is Nothing Then
                Session.Add(strLokey + "EntColl", ColnEntVar)
            Else
                Session.Item(strLokey + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reloads ColnEntVar from the same per-screen Session key. When nothing is stored yet, it
    ''' rebuilds the entries through procInitEntVar, so the array is set after this call in either
    ''' case.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strLokey As String

            strLokey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)

            If Not Session.Item(strLokey + "EntColl") Is Nothing Then
                ColnEntVar = Session.Item(strLokey + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Saves dsFlds under the screen id plus "Dsflds" so that the field dataset survives across
    ''' postbacks of this screen.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strLokey As String

            strLokey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session.Item(strLokey + "Dsflds") Is Nothing Then
                Session.Add(strLokey + "Dsflds", dsFlds)
            Else
                Session.Item(strLokey + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' When no dataset is stored for this screen, dsFlds keeps whatever value it already had;
    ''' unlike GetEntColFrmStorage, there is no fallback initialisation.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strLokey As String

            strLokey = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Not Session.Item(strLokey + "Dsflds") Is Nothing Then
                dsFlds = Session.Item(strLokey + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''Assigns the session values to the language and date   ''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language from the session takes priority; the branch default language is
            ' used only when the browser language is absent. strlang is later used to localise
            ' error messages.
            If Not IsNothing(Session.Item("evUsrBrwLang")) Then
                strlang = Session.Item("evUsrBrwLang")
            Else
                strlang = Session.Item("evBrDefLangId")
            End If
            Me.tdBusDt.InnerText = Session.Item("evBusnsDt")
            Me.sbDatePnl.InnerText = Now.Date
            ' Resets the record-modified status on every refresh, so a change flag does not carry
            ' over from an earlier request.
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''Assigns the entitlement parameters to the respective fields''''''''
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ProcAsgnEntValues()
        Try
            ' Copies hidden-value positions 1 and 2 into their own hidden fields and shows
            ' position 3 as the menu path.
            Me.HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            Me.tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            ' Joins bank and branch as "Bank-Branch". If either session value is missing, & treats
            ' it as an empty string, giving for example "-Branch".
            Me.tdBankName.InnerText = Session.Item("evBnkName") & "-" & Session.Item("evBrName")
            Me.LBLCmpName.Text = Session.Item("evCmpName")
            Me.tdPrdDesc.InnerText = Session.Item("evPrdDesc")
            Me.sbUsrPnl.InnerText = Session.Item("evUsrId") & "[" & Session.Item("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

#Region "Action Events"
    ''' <summary>
    ''' Saves the record as a draft. Any return other than "-1" shows the text held in ToolTxt with
    ''' the flag False. On "-1" it reloads from the dataset, marks key and non-key fields for
    ''' clearing through ViewState, sets HdnErrMsgTxt to "-1" and shows message "N" with the flag
    ''' True.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim StrTemp
            StrTemp = FnSaveValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads history values. On "-1" the fields are refilled but not marked for clearing, non-key
    ''' fields are shown with the first flag False and the second flag True, and the buttons are
    ''' enabled.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim StrTemp
            StrTemp = FnGetHistoryValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same as the history action except that the draft loader is called and the first
    ''' FnShowNonKeyFlds flag is True.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim StrTemp
            StrTemp = FnGetDraftValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads unauthorised values. On "-1" it shows non-key fields with both flags False, disables
    ''' both the key and sub-key controls and enables the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim StrTemp
            StrTemp = FnGetUnauthorised()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approval follows the same save path and outcome handling as ProcDraftAction; only the button
    ''' that triggers it differs.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim StrTemp
            StrTemp = FnSaveValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reject uses the same FnSaveValues call and the same clearing and message steps as approval
    ''' and draft.
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim StrTemp
            StrTemp = FnSaveValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Confirm repeats the shared save path: "-1" reloads, marks key and non-key fields for
    ''' clearing and shows message "N".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim StrTemp
            StrTemp = FnSaveValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Execution does not reload from the dataset or set the ViewState clear flags; on "-1" it only
    ''' sets HdnErrMsgTxt and shows message "E" instead of "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrTemp
            StrTemp = FnExecuteValues()
            If StrTemp <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On "-1" a delete reloads from the dataset and shows message "N", but leaves the ClrKeyFlds
    ''' and ClrNonKeyFlds ViewState values as they were.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim StrDeleteRtnValue
            StrDeleteRtnValue = FnDeleteValues()
            If StrDeleteRtnValue <> "-1" Then
                FnShowMsgPage(Me.ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region
#End Region


End Class
End Namespace
