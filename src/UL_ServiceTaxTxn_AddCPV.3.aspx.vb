Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState
Imports System.Web
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports Microsoft.VisualBasic
Imports System.Web.Util
Imports System.DBNull
Imports System.Exception
Imports System.Web.HttpContext
Imports System.Web.Configuration
Imports System.Web.HttpServerUtility
Imports System.Security.Cryptography.X509Certificates.X500DistinguishedName
Imports TTAlerts.FRW.TTAlerts
Imports WELNONOFRW.FRW.CW
Imports WELNONOFRW.FRW.TTCustomExceptions
Imports WELNONOFRW.FRW.TTErrorHandler
Imports TTWebFrw.FRW.TTM
Imports OMObj = OM_FAS
Imports DALObj = DAL_FAS

Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

#Region "Control Events"
    ''' <summary>
    ''' Runs when the hidden message button posts back after the user answers a message. If the
    ''' answer is "Y" and the last returned messages include BRExceptions, it replays the current
    ''' toolbar action with override allowed. Otherwise it either navigates up a level
    ''' (IsFromPostBack) or consumes a pending event flag. If neither applies, it rolls the screen
    ''' back to the previous toolbar action held in ViewState("PreTBAction").
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim blnIsProcessRecord As Boolean = False
            Dim strProceed As String
            ' HdnErrMsgvalue carries the user's answer to the message: "Y" to proceed, "N" to
            ' decline.
            strProceed = HdnErrMsgvalue.Value 'Field which captures Info msg Proceed
            ' VB's And does not short-circuit, so FnIsMsgTypeExist runs even when the answer is
            ' not "Y"; use AndAlso if that call must be skipped.
            If strProceed = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                ' The flag is set before the toolbar action is replayed, so the replay sees it;
                ' Page_Unload puts it back to False at the end of the request.
                blnAllowOverride = True
                ' The operation tag is restored to the action that raised the message, so
                ' FnToolbarActions replays that same action rather than the current one.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' Clearing the answer keeps a later postback from reading a stale "Y" and
                ' replaying the action again.
                HdnErrMsgvalue.Value = ""
            Else
                '************************CB Code*******************
                If ViewState("IsFromPostBack") = "True" Then
                    ' Registers the script that sends the browser to the parent menu link.
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ' Reset so that the next hidden-button postback does not navigate up again.
                    ViewState("IsFromPostBack") = "False"
                    Dim StrScreenID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
                    ' Dropping both per-screen caches forces a fresh start on the next visit.
                    ' GetEntColFrmStorage rebuilds the collection through procInitEntVar, and
                    ' GetDsfldsFrmSession finds nothing to restore.
                    Session(StrScreenID & "EntColl") = Nothing
                    Session(StrScreenID & "Dsflds") = Nothing
                    Exit Sub
                End If

                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim _IsFromEventValues() As String
                    ' The value has the form "flag#controlId". For example, "True#txtAmt" splits
                    ' into two parts, so the flag becomes "True" and focus moves to txtAmt. With
                    ' three or more parts no case matches, and the raw string stays as it is, so
                    ' it will not equal "True" below.
                    _IsFromEventValues = ViewState("IsFromEvent").Split("#")
                    Select Case _IsFromEventValues.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = _IsFromEventValues(0)
                        Case 2
                            ViewState("IsFromEvent") = _IsFromEventValues(0)
                            SetFocus(_IsFromEventValues(1))
                    End Select
                End If
                '************************CB Code*******************
                If ViewState("IsFromEvent") <> "True" Then
                    ' Only the "C" toolbar action with a pending Process message needs this check.
                    ' "N" marks the record for cancellation. Any other answer on a page with a
                    ' child page saves the current tag and switches the previous action to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If strProceed = "N" Then
                                blnIsProcessRecord = True
                            Else
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If

                    ' Data is read back from the dataset before any of the branches below change
                    ' the operation tag.
                    FnRetriveFromDs()
                    ' Declining the Process message cancels the work and resets the screen to "Z".
                    If blnIsProcessRecord Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf (StrScrType = "V" And ViewState("PreTBAction") = "V") Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Whatever branch ran, the operation tag and the toolbar field are both set to
                    ' PreTBAction, so the client and the server agree on the current mode.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' The event flag is consumed once it is seen, so only one postback skips the
                    ' rollback.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' strlang picks the message language; it is set in ProcRefreshSessions.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Control and Form Level Events"
    ''' <summary>
    ''' This executes when the Forms is unloded from server.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Releases page-level references and resets the page flags at the end of every request.
        ' The override and child-page flags are back at False before the next request sets them
        ' again.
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
            IsChildPage = False
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Page Methods"
    ''' <summary>
    ''' Initialize the Control and Page Level Variants
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub procInitEntVar()
        '############################################################
        'This will initialize the values of the entitlement variables
        '############################################################
        Try
            ' ReDim with bound 23 gives 24 slots, indices 0 to 23, one for each of the 24 entries
            ' filled below. A new entitlement variable needs this bound raised if its eEntVar
            ' value exceeds 23.
            ReDim ColnEntVar(23)
            ' Each entry is a Collection with two keyed items: "INNERTEXT" holds the value and
            ' "NAME" holds the variable name. Adding the same key twice to a Collection throws.
            ColnEntVar(eEntVar.evUsrId) = New Collection()
            ColnEntVar(eEntVar.evUsrId).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(eEntVar.evUsrId).Add("evUsrId", "NAME")

            ColnEntVar(eEntVar.evJobRole) = New Collection()
            ColnEntVar(eEntVar.evJobRole).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(eEntVar.evJobRole).Add("evJobRole", "NAME")

            ColnEntVar(eEntVar.evLogDt) = New Collection()
            ColnEntVar(eEntVar.evLogDt).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(eEntVar.evLogDt).Add("evLogDt", "NAME")

            ColnEntVar(eEntVar.evLogTime) = New Collection()
            ColnEntVar(eEntVar.evLogTime).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(eEntVar.evLogTime).Add("evLogTime", "NAME")

            ColnEntVar(eEntVar.evMnuId) = New Collection()
            ' Menu id, screen id and access rights come from the pipe-separated hidden field
            ' HdnPageQryStrVal; most other values come from Session.
            ColnEntVar(eEntVar.evMnuId).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), "INNERTEXT")
            ColnEntVar(eEntVar.evMnuId).Add("evMnuId", "NAME")

            ColnEntVar(eEntVar.evScrId) = New Collection()
            ColnEntVar(eEntVar.evScrId).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID), "INNERTEXT")
            ColnEntVar(eEntVar.evScrId).Add("evScrId", "NAME")

            ColnEntVar(eEntVar.evOprtnTag) = New Collection()
            ' The operation tag starts at "Z", the same value the cancel and view paths in
            ' btnHdnErrMsg_ServerClick return to.
            ColnEntVar(eEntVar.evOprtnTag).Add("Z", "INNERTEXT")
            ColnEntVar(eEntVar.evOprtnTag).Add("evOprtnTag", "NAME")

            ColnEntVar(eEntVar.evRecStatus) = New Collection()
            ColnEntVar(eEntVar.evRecStatus).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evRecStatus).Add("evRecStatus", "NAME")

            ColnEntVar(eEntVar.evTaskName) = New Collection()
            ColnEntVar(eEntVar.evTaskName).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evTaskName).Add("evTaskName", "NAME")

            ColnEntVar(eEntVar.evBrId) = New Collection()
            ColnEntVar(eEntVar.evBrId).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(eEntVar.evBrId).Add("evBrId", "NAME")

            ColnEntVar(eEntVar.evBrName) = New Collection()
            ColnEntVar(eEntVar.evBrName).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(eEntVar.evBrName).Add("evBrName", "NAME")

            ColnEntVar(eEntVar.evBusnsDt) = New Collection()
            ColnEntVar(eEntVar.evBusnsDt).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(eEntVar.evBusnsDt).Add("evBusnsDt", "NAME")

            ColnEntVar(eEntVar.evBrCyId) = New Collection()
            ColnEntVar(eEntVar.evBrCyId).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(eEntVar.evBrCyId).Add("evBrCyId", "NAME")

            ColnEntVar(eEntVar.evBrDefLangId) = New Collection()
            ColnEntVar(eEntVar.evBrDefLangId).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(eEntVar.evBrDefLangId).Add("evBrDefLangId", "NAME")

            ColnEntVar(eEntVar.evAccessRights) = New Collection()
            ColnEntVar(eEntVar.evAccessRights).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.AccessRights), "INNERTEXT")
            ColnEntVar(eEntVar.evAccessRights).Add("evAccessRights", "NAME")

            ColnEntVar(eEntVar.evDateTime) = New Collection()
            ColnEntVar(eEntVar.evDateTime).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(eEntVar.evDateTime).Add("evDateTime", "NAME")

            ColnEntVar(eEntVar.evUsrBrwLang) = New Collection()
            ColnEntVar(eEntVar.evUsrBrwLang).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(eEntVar.evUsrBrwLang).Add("evUsrBrwLang", "NAME")

            ColnEntVar(eEntVar.evGenUniqueID) = New Collection()
            ' The ASP.NET session id fills the unique-id slot, so it stays the same for every
            ' request in one session.
            ColnEntVar(eEntVar.evGenUniqueID).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(eEntVar.evGenUniqueID).Add("evGenUniqueID", "NAME")

            ColnEntVar(eEntVar.evOMSplValue) = New Collection()
            ColnEntVar(eEntVar.evOMSplValue).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evOMSplValue).Add("evOMSplValue", "NAME")

            ColnEntVar(eEntVar.evOMSessionValue) = New Collection()
            ColnEntVar(eEntVar.evOMSessionValue).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evOMSessionValue).Add("evOMSessionValue", "NAME")

            ColnEntVar(eEntVar.evCmpName) = New Collection()
            ColnEntVar(eEntVar.evCmpName).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(eEntVar.evCmpName).Add("evCmpName", "NAME")

            ColnEntVar(eEntVar.evRecModifiedStatus) = New Collection()
            ColnEntVar(eEntVar.evRecModifiedStatus).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evRecModifiedStatus).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(eEntVar.evModifiedBy) = New Collection()
            ColnEntVar(eEntVar.evModifiedBy).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evModifiedBy).Add("evModifiedBy", "NAME")

            ColnEntVar(eEntVar.evModifiedDate) = New Collection()
            ColnEntVar(eEntVar.evModifiedDate).Add("", "INNERTEXT")
            ColnEntVar(eEntVar.evModifiedDate).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace and leaves the handling to the calling
            ' event, which publishes the error and redirects.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the parent menu entry of this screen, builds its link, and registers a startup
    ''' script that calls FnLinkUp with that link.
    ''' </summary>
    Private Sub ProcBtnUp()
        ' To Enable Top Level Menu
        Try
            Dim dsTopMenuList As New Data.DataSet
            Dim StrLink As String, StrUpLink As String, StrMnuType As String, StrUPMenuScript As String, strUpDtlsFrmQS As String
            Dim objRow As DataRow
            ' The first argument joins screen id, user id and the current time of day into one
            ' string, so it differs on every call.
            dsTopMenuList = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Session("evUsrId").ToString(), Session("evJobRole").ToString())

            If dsTopMenuList.Tables.Count > 0 Then
                objRow = dsTopMenuList.Tables(0).Rows(0)
                ' The hidden field is saved and then overwritten with the parent's
                ' MId|ScrId|MenuPath|AccessRights. This lets FnRetPageHdnVal, which reads this
                ' field, return the parent's values when the link is built.
                strUpDtlsFrmQS = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(objRow.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += (FnChkDBNull(objRow.Item("AccessRights"), "String").Trim)
                StrUpLink = FnChkDBNull(objRow.Item("link"), "String").Trim
                StrMnuType = FnChkDBNull(objRow.Item("MnuType"), "String").Trim

                ' Menu type "M" uses the stored link as it is. Any other type gets ACR, MID, SCR
                ' and MPT query parameters taken from the parent values, giving a link of the form
                ' page?ACR=..&MID=..&SCR=..&MPT=...
                If StrMnuType = "M" Then
                    StrLink = StrUpLink
                Else
                    StrLink = StrUpLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.AccessRights) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
                End If

                ' Restoring the saved value puts this page's own menu, screen and rights back,
                ' because every later FnRetPageHdnVal call depends on them.
                HdnPageQryStrVal.Value = strUpDtlsFrmQS
                objRow = Nothing

                ' The link is placed inside a single-quoted JavaScript string literal.
                StrUPMenuScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrLink & "')</SCRIPT>"
                ' RegisterStartupScript emits the script once per key per request, so a second
                ' registration under "UpMenu" in the same request is ignored.
                RegisterStartupScript("UpMenu", StrUPMenuScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works like ProcBtnUp but asks for the top-level menu entry through FnGetTopMenuDetl. It
    ''' registers under the separate key "CloseMenu", so both scripts can be registered in one
    ''' request.
    ''' </summary>
    Private Sub ProcBtnClose()
        ' To Enable Top Level Menu
        Try
            Dim dsTopMenuList As New Data.DataSet
            Dim StrLink As String, StrUpLink As String, StrMnuType As String, StrUPMenuScript As String, strupDtlsFrmQs As String
            Dim objRow As DataRow
            dsTopMenuList = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId), Session("evUsrId").ToString(), Session("evJobRole").ToString())

            If dsTopMenuList.Tables.Count > 0 Then
                objRow = dsTopMenuList.Tables(0).Rows(0)
                ' The same save, overwrite and restore of the hidden field as in ProcBtnUp, so the
                ' link is built from the top menu's values.
                strupDtlsFrmQs = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(objRow.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += (FnChkDBNull(objRow.Item("AccessRights"), "String").Trim)
                StrUpLink = FnChkDBNull(objRow.Item("link"), "String").Trim
                StrMnuType = FnChkDBNull(objRow.Item("MnuType"), "String").Trim

                If StrMnuType = "M" Then
                    StrLink = StrUpLink
                Else
                    StrLink = StrUpLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.AccessRights) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
                End If
                HdnPageQryStrVal.Value = strupDtlsFrmQs
                objRow = Nothing
                StrUPMenuScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrLink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrUPMenuScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Save the Entire Entitlement Collection into the 'Session' at the end of every dataaction
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnEntColintoStorage()
        ' Stores the entitlement array in Session under the screen id plus "EntColl". Each screen
        ' therefore keeps its own collection within one user session, and GetEntColFrmStorage
        ' reads it back on the next postback.
        Try
            Dim strScrIdKey As String

            strScrIdKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            If Session(strScrIdKey & "EntColl") Is Nothing Then
                Session.Add(strScrIdKey & "EntColl", ColnEntVar)
            Else
                Session(strScrIdKey & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Retrives Entitlement collection from 'Session"  on post backs.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetEntColFrmStorage()
        ' Restores the entitlement array for this screen, or builds a new one through
        ' procInitEntVar when none is stored, as on a first visit or after
        ' btnHdnErrMsg_ServerClick cleared it.
        Try
            Dim strScrIdKey As String

            strScrIdKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            If (Not Session(strScrIdKey & "EntColl") Is Nothing) Then
                ColnEntVar = Session(strScrIdKey & "EntColl")
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Save the Entire Dataset into the Storage - 'Session"
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AsgnDsfldsintoSession()
        ' Stores dsFlds in Session under the screen id plus "Dsflds", the key that
        ' GetDsfldsFrmSession reads and btnHdnErrMsg_ServerClick clears.
        Try
            Dim strScrIdKey As String

            strScrIdKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            If Session(strScrIdKey & "Dsflds") Is Nothing Then
                Session.Add(strScrIdKey & "Dsflds", dsFlds)
            Else
                Session(strScrIdKey & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Retrives the Entire Dataset from the Session Object
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrIdKey As String

            strScrIdKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            ' With nothing stored, dsFlds keeps whatever value it already has; unlike the
            ' entitlement collection, there is no fallback that builds a fresh dataset.
            If Not Session(strScrIdKey & "Dsflds") Is Nothing Then
                dsFlds = Session(strScrIdKey & "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '############CB Code########################
    ''' <summary>
    ''' This function refreshes the page values from the Session variables
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcRefreshSessions()
        ' The language comes from the user's browser language when Session holds one, and from the
        ' branch default otherwise; error messages built in the catch blocks use it.
        Try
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
            ' StrScrType is read from the query string on each call; btnHdnErrMsg_ServerClick
            ' compares it with "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Assigns Entitlement Values
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ProcAsgnEntValues()
        Try
            '-----Assign Entitlement Values
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuId)
            ' Screen id and menu id are copied into hidden fields, while the menu path, bank,
            ' branch, company and product names go into visible labels.
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.ScreenID)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, eHdnQryStr.MenuPath)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            ' The user panel shows the user id followed by the job role in brackets, for example
            ' "u1[Teller]".
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"

        Catch ex As Exception
            Throw
        End Try
    End Sub


#End Region

End Class
End Namespace
