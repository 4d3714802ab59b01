Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports TTSelectorWeb.Selector

Imports WELNONOFRW
Imports WELNONOFRW.Security
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page

#Region "Screen Specific Code 2"

    Private Sub btnHdnErrMsg_ServerClick(sender As Object, e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            Dim BlnDoPostBack As Boolean = False
            Dim StrHdnValue As String = Me.HdnErrMsgvalue.Value
            If StrHdnValue = "Y" And FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("BRExceptions")) = True Then
                Me.blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                Call FnToolbarActions(Me.ToolTxt.Value.Trim, True)
                Me.HdnErrMsgvalue.Value = ""
            ElseIf Me.ViewState("IsFromPostBack") = "True" Then
                Call ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                Me.ViewState("IsFromPostBack") = "False"
                Dim StrPageQryStr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(StrPageQryStr & "EntColl") = Nothing
                Session(StrPageQryStr & "Dsflds") = Nothing
                Exit Sub
            Else
                If Not (IsNothing(Me.ViewState("IsFromEvent"))) Then
                    Dim Chnstrarr() As String = Me.ViewState("IsFromEvent").Split("#")
                    Select Case Chnstrarr.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = Chnstrarr(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = Chnstrarr(0)
                            MyBase.SetFocus(Chnstrarr(1))
                    End Select
                End If
                If Me.ViewState("IsFromEvent") <> "True" Then
                    If ToolTxt.Value = "C" AndAlso FnIsMsgTypeExist(Me.ViewState("StrRtnErrMsg"), UCase("Process")) Then
                        If StrHdnValue = "N" Then
                            BlnDoPostBack = True
                        Else
                            If blnHasChildPage Then
                                Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                Me.ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    If BlnDoPostBack = True Then
                        Me.ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                        Me.ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                        Call FnToolbarActions(Me.ViewState("PreTBAction"), True)
                    End If
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex) ' log the error
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx") ' redirect user to a friendly error-page.
        End Try
    End Sub
#End Region

#Region "Screen Specific Functions"
    '<summary>
    'Name of the procedure : Page_Unload
    'Synopsis              : To save and maintain objects in session
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * set objects to nothing
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED:  SL-11372,SL-10146 
    ' MODIFIED: 
    '</summary>

    Private Sub Page_Unload(sender As System.Object, e As System.EventArgs) Handles Me.Unload
        Try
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
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            'SL-12220:start
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
            'SL-12220:end
        End Try
    End Sub
    '<summary>
    'Name of the procedure : procInitEntVar
    'Synopsis              : To Initialise column array
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Init Col Array
    '                        * Add entity variable to the array
    '                        * Init Columns
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub procInitEntVar()
        Try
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
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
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
            ColnEntVar(14).Add((FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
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

    '<summary>
    'Name of the procedure : ProcBtnUp
    'Synopsis              : Navigate to top menu for which current menu is a link
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Get Top menu details if this menu links to one
    '                        * Frame script call to reload page and pass link to the page
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub ProcBtnUp()
        Try

            Dim dsUpMenu As New DataSet
            Dim StrURL As String, StrMnuType As String

            dsUpMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole")))
            If dsUpMenu.Tables.Count > 0 Then
                Dim drUpMenu As DataRow
                Dim StrTempQryStr As String
                Dim StrScrName As String
                Dim ChildScr() As String
                drUpMenu = dsUpMenu.Tables(0).Rows(0)
                StrTempQryStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(drUpMenu.Item("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drUpMenu.Item("ScrId"), "String")) + "|"

                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drUpMenu.Item("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drUpMenu.Item("AccessRights"), "String"))
                StrScrName = Trim(FnChkDBNull(drUpMenu.Item("link"), "String"))
                StrMnuType = Trim(FnChkDBNull(drUpMenu.Item("MnuType"), "String"))
                If StrMnuType = "M" Then
                    StrURL = StrScrName
                Else
                    ChildScr = New String() {StrScrName, "?ACR=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "&MID=", _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "&SCR=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), _
                    "&MPT=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)}
                    StrURL = String.Concat(ChildScr)
                End If
                HdnPageQryStrVal.Value = StrTempQryStr
                drUpMenu = Nothing

                Dim StrScript As String = "<SCRIPT language='javascript'>FnLinkUp('" & StrURL & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", StrScript)

            End If

        Catch
            Throw
        End Try
    End Sub

    '<summary>
    'Name of the procedure : ProcBtnClose
    'Synopsis              : Navigate to respective top menu for present menu
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Get the respective top menu
    '                        * Get top menu details and navigate to that page  
    '                        with additional query string informations
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub ProcBtnClose()
        Try

            Dim dsTopMenu As New DataSet
            Dim StrURL As String, StrMnuType As String
            'Start SL-15786
            dsTopMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CStr(Session("evUsrId")), CStr(Session("evJobRole"))) 'SL-13517
            'End SL-15786
            If dsTopMenu.Tables.Count > 0 Then
                Dim drTopMenu As DataRow
                Dim StrTempQryStr As String
                Dim StrScrName As String
                Dim ChildScr() As String
                drTopMenu = dsTopMenu.Tables(0).Rows(0)
                StrTempQryStr = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = Trim(FnChkDBNull(drTopMenu.Item("MId"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drTopMenu.Item("ScrId"), "String")) + "|"

                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drTopMenu.Item("MenuPath"), "String")) + "|"
                HdnPageQryStrVal.Value += Trim(FnChkDBNull(drTopMenu.Item("AccessRights"), "String"))
                StrScrName = Trim(FnChkDBNull(drTopMenu.Item("link"), "String"))
                StrMnuType = Trim(FnChkDBNull(drTopMenu.Item("MnuType"), "String"))
                If StrMnuType = "M" Then
                    StrURL = StrScrName
                Else
                    ChildScr = New String() {StrScrName, "?ACR=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "&MID=", _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "&SCR=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), _
                    "&MPT=", FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)}
                    StrURL = String.Concat(ChildScr)
                End If

                HdnPageQryStrVal.Value = StrTempQryStr
                drTopMenu = Nothing

                Dim StrScript As String = "<SCRIPT language='javascript'>FnLinkUp('" & StrURL & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrScript)

            End If

        Catch
            Throw
        End Try
    End Sub


    '<summary>
    'Name of the procedure : AsgnEntColintoStorage
    'Synopsis              : Assign Enterprise variables collection to session varibale
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Store Enterprise variables collection to session variable using the query string value
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrPageQryStr As String
            StrPageQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageQryStr & "EntColl") Is Nothing _
            Then
                Session.Add(StrPageQryStr & "EntColl", ColnEntVar)
            Else
                Session.Item(StrPageQryStr & "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    '<summary>
    'Name of the procedure : GetEntColFrmStorage
    'Synopsis              : Fetch Enterprise variables collection from storage
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Get Enterprise variables collection from storage using the query string value
    '                        * If it does not exist in storage, get from processing of ent var init
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrPageQryStr As String
            StrPageQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(StrPageQryStr & "EntColl") Is Nothing) Then
                ColnEntVar = CType(Session(StrPageQryStr & "EntColl"), Collection())
            Else
                Call procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    '<summary>
    'Name of the procedure : AsgnDsfldsintoSession
    'Synopsis              : Assign dsFlds collection to session varibale
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Store dsFlds collection to session variable using the query string value
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrPageQryStr As String
            StrPageQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageQryStr & "Dsflds") Is Nothing _
            Then
                Session.Add(StrPageQryStr & "Dsflds", dsFlds)
            Else
                Session.Item(StrPageQryStr & "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    '<summary>
    'Name of the procedure : GetDsfldsFrmSession
    'Synopsis              : Fetch dsFlds collection from storage
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Get dsFlds collection from storage using the query string value
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrPageQryStr As String
            StrPageQryStr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not (Session(StrPageQryStr & "Dsflds") Is Nothing) Then
                dsFlds = CType(Session(StrPageQryStr & "Dsflds"), DataSet)
            End If
        Catch
            Throw
        End Try
    End Sub
    '<summary>
    'Name of the procedure : ProcRefreshSessions
    'Synopsis              : Refresh Session values
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Get values for user, date & time, business date from session variables & display
    '                        * Disable ModifyRecord flag
    '                        * Get ScreenType flag value 
    '                            V - Verify
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = CStr(Session("evUsrBrwLang"))
            Else
                strlang = CStr(Session("evBrDefLangId"))
            End If
            'start SL-19955
            tdBusDt.InnerText = CStr(Session("evBusnsDt"))
            sbDatePnl.InnerText = Now.Date()
            'end SL-19955
            Call FnRecModifyStatus(False)
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub


    '<summary>
    'Name of the procedure : ProcAsgnEntValues
    'Synopsis              : Assign enterprise variables to session variables
    'Parameters            : Nil
    'Governing Database    : Nil
    'Broad Steps           : * Assign query string values to session var
    '                        * Assign Bank & branch, User & CompanyName information 
    '                         (LBLCMPNAME Included, in The Code behind to avoid Compbs)
    'Local Variables       : Nil
    'Return                : Nil
    'Modification History
    ' CREATED: SL-13517 
    ' MODIFIED: 
    '</summary>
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
