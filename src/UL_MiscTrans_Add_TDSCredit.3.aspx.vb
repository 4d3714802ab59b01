#Region "Imports Directives"

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Web.UI.Page
Imports System.Web.HttpServerUtility
Imports System.Web.UI.HtmlTextWriter
Imports System.Web.UI.ScriptManager
Imports System.Web.UI.ScriptManagerProxy
Imports System.Web.UI.UpdatePanel
Imports System.Resources.ResourceManager
Imports System.Globalization.CultureInfo
Imports System.Web.HttpRequest
Imports TTSelector.ListSelector
Imports TTSelector.ListSelector_Json
Imports TTSelector.ascx_InstrSelectorTable
Imports DAL_FAS.ClsGLTran
Imports TTSelector.ClsAccSelector
Imports DAL_FAS.ClsParamHelp
Imports System.Web.Services
Imports OM_FAS.OM
Imports WELNONOFRW.FRW
Imports OM_FAS.Zalravo_Integration
#End Region

Namespace WELNONO
Partial Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page

#Region "Procedures & Functions"

    ''' <summary>
    '''   Routine Name - btnHdnErrMsg_ServerClick
    '''   Created Date - 22-Aug-2005
    '''   Description - This routine is used to retrive values from Dataset and updates the screen.
    ''' </summary>
    ''' <param name="sender">Represents object that triggers the event.</param>
    ''' <param name="e">Indicates event parameters.</param>
    ''' <returns>None.</returns>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        'the event is triggered if the process rule gives an err msg   
        Dim BlnActionsComplete As Boolean
        Dim ProcGetStatus As String
        Dim StrPageLinkupVal As String

        Try
            BlnActionsComplete = False
            ProcGetStatus = HdnErrMsgvalue.Value
            If ProcGetStatus = "Y" And FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"

                    StrPageLinkupVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrPageLinkupVal & "EntColl") = Nothing
                    Session(StrPageLinkupVal & "Dsflds") = Nothing

                    Exit Sub
                End If

                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim VerOthrMsgSpt() As String
                    VerOthrMsgSpt = ViewState("IsFromEvent").Split("#")
                    Select Case VerOthrMsgSpt.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = VerOthrMsgSpt(0)
                        Case 2
                            ViewState("IsFromEvent") = VerOthrMsgSpt(0)
                            SetFocus(VerOthrMsgSpt(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then

                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(ViewState("StrRtnErrMsg"), UCase("Process")) Then
                            If ProcGetStatus = "N" Then
                                BlnActionsComplete = True
                            Else

                                If blnHasChildPage = True Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If
                    ''Retrive values from dataset for screen fields.
                    ''
                    FnRetriveFromDs()
                    If BlnActionsComplete Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    Else
                        If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                            ViewState("PreTBAction") = "Z"
                            FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                            FnToolbarActions(ViewState("PreTBAction"), True)
                        End If
                    End If
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err().Number, Err().Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - Page_Unload
    '''   Created Date - 22-Aug-2005
    '''   Description - This routine initializes the declared variables.
    ''' </summary>
    ''' <param name="sender">Represents object that triggers the event.</param>
    ''' <param name="e">Indicates event parameters.</param>
    ''' <returns>None.</returns>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err().Number, Err().Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Functions"


#Region "Entitlement Functions"
    ''' <summary>
    '''   Routine Name - procInitEntVar()
    '''   Created Date - 25-Aug-2005
    '''   Description - This function is used for to initialize the collection values.
    '''                 Collection is used to handle the screen control values.
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub procInitEntVar()
        Try

            'sets the size of the column object variable array         
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection     ' create a new collection  
            'evUsrLangId refers to session variables values
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT") 'name to the user who has logged into the system
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT") 'role of the user who has logged into the system
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT") 'last modified /logged date of the user
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT") 'last modified /logged time of the user
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT") 'menuid to which the screen belongs
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT") 'screenid to which the screen is linked to
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT")   'operation type of the module .. its a default value
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")    'record status default is made null
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")     ' task name default is made null
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT") 'Branchid of the logged in user(default branchid)
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT") 'branch name of the logged in user
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT") 'businsess date for the user
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT") 'branch currency code of the branch of logged in user
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT") 'Default language of the user
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT") 'assign the variable with Security profile of the user
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT") 'session for last modified date and time 
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT") 'browser language
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            'Object Manager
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

    ''' <summary>
    '''   Routine Name - ProcBtnUp
    '''   Created Date - 26-Oct-2007
    '''   Description - To call the immdeiate parent page screen in the child page.
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub ProcBtnUp()
        Dim WDsMenu As New DataSet

        Dim StrUpLinkActual, StrLinkName, MnuType, StrScript As String
        Dim StrLinkvalue As String
        Try
            WDsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString,
                                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1),
                                    Session("evUsrId"), Session("evJobRole"))
            If WDsMenu.Tables.Count > 0 Then
                With WDsMenu.Tables(0).Rows(0)
                    StrLinkvalue = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    StrUpLinkActual = FnChkDBNull(.Item("link"), "String").Trim

                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If MnuType = "M" Then
                        StrLinkName = StrUpLinkActual
                    Else
                        StrLinkName = StrUpLinkActual + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = StrLinkvalue
                End With
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrLinkName & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", StrScript)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - ProcBtnClose
    '''   Created Date - 26-Oct-2007
    '''   Description - To call the Top parent page screen in the child page.
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub ProcBtnClose()
        Dim WDsMenu As New DataSet ' variables used in the function procbtnclose of type dataset,string
        Dim StrTopLinkActual, StrLinkName, MnuType, StrScript As String
        Dim StrLinkvalue As String
        Try
            WDsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString,
                                                FnRetPageHdnVal(HdnPageQryStrVal.Value, 1),
                                                Session("evUsrId"), Session("evJobRole"))
            If WDsMenu.Tables.Count > 0 Then
                With WDsMenu.Tables(0).Rows(0)
                    StrLinkvalue = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = FnChkDBNull(.Item("MId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("ScrId"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("MenuPath"), "String").Trim + "|"
                    HdnPageQryStrVal.Value += FnChkDBNull(.Item("AccessRights"), "String").Trim
                    StrTopLinkActual = FnChkDBNull(.Item("link"), "String").Trim
                    MnuType = FnChkDBNull(.Item("MnuType"), "String").Trim
                    If MnuType = "M" Then
                        StrLinkName = StrTopLinkActual
                    Else
                        StrLinkName = StrTopLinkActual + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = StrLinkvalue
                End With
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrLinkName & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

#Region "Session Storage Functions"

    ''' <summary>
    '''   Routine Name - AsgnEntColintoStorage
    '''   Created Date - 25-Oct-2007
    '''   Description - Collection is stored in session with respect to the child screen link-up value 
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub AsgnEntColintoStorage()
        Dim StrPageLinkupVal As String
        Try
            StrPageLinkupVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageLinkupVal + "EntColl") Is Nothing Then
                Session.Add(StrPageLinkupVal + "EntColl", ColnEntVar)
            Else
                Session(StrPageLinkupVal + "EntColl") = ColnEntVar
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - GetEntColFrmStorage
    '''   Created Date - 25-Oct-2007
    '''   Description - Collection is got back from session with respect to the child screen link-up value 
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub GetEntColFrmStorage()
        Dim StrPageLinkupVal As String
        Try
            StrPageLinkupVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPageLinkupVal + "EntColl") Is Nothing Then
                ColnEntVar = CType(Session(StrPageLinkupVal + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - AsgnDsfldsintoSession
    '''   Created Date - 26-Oct-2007
    '''   Description - Datatset is stored in session with respect to the child screen link-up value 
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub AsgnDsfldsintoSession()
        Dim StrPageLinkupVal As String
        Try
            StrPageLinkupVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageLinkupVal + "Dsflds") Is Nothing Then
                Session.Add(StrPageLinkupVal + "Dsflds", dsFlds)
            Else
                Session(StrPageLinkupVal + "Dsflds") = dsFlds
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - GetDsfldsFrmSession
    '''   Created Date - 25-Oct-2007
    '''   Description - collection is got back from session with respect to the child screen link-up value 
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub GetDsfldsFrmSession()
        Dim StrPageLinkupVal As String
        Try
            StrPageLinkupVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrPageLinkupVal + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(StrPageLinkupVal + "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub

#End Region

    ''' <summary>
    '''   Routine Name - ProcRefreshSessions
    '''   Created Date - 17-Jan-2008
    '''   Description - To refresh the session value
    ''' </summary>
    ''' <returns>None.</returns>
    Private Sub ProcRefreshSessions()
        Try

            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)

            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    '''   Routine Name - ProcAsgnEntValues
    '''   Created Date - 17-Jan-2008
    '''   Description - This function is used for assign the values which commonly repeated when we move to different menu and screen.
    '''                 HdnPagaQryStringValue is assigned with menuid,screenid, menupath for all the screens.
    ''' </summary>
    ''' <returns>None.</returns>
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


End Class
End Namespace
