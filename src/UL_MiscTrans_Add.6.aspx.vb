#Region "NameSpace"
Imports OM_FAS
Imports TTDateWeb.TTDateFunctions
Imports Selector.UserPrefcalender.Shared.Localization
Imports TTDataAccess.DTACCESSFunctions
Imports TTSelector.ucTextBoxDB

Namespace WELNONO
#End Region
    Partial Class UL_MiscTrans_Add_BPV : Inherits System.Web.UI.Page
#Region "Member Variables"

#End Region
#Region "Procedures"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Set Init Values to the variable
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' 	3/5/2005	Created
        ''' </history>
        ''' -----------------------------------------------------------------------------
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
                ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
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
            Catch ex As Exception
                Throw
            End Try
        End Sub


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This hook procedure of Built-in function is called immediately
        '''     before the Up toolbar button event is processed.
        ''' </summary>
        ''' <remarks>
        '''     This hook procedure of Built-in function is called immediately
        '''     before the Up toolbar button event is processed.
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcBtnUp()
            Try

                Dim _objDataSet As DataSet = New DataSet
                Dim _strLnkUrl As String
                Dim _srtMnuType As String
                Dim _strBtnFunction As String
                Dim _strPageHdnTxt As String

                _objDataSet = ObjOmMgr.FnGetUpMenuDetl( _
                              FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                              FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                'Return Value - Dataset contains Datatable
                '                        - dtLnkUrl(Urlname)
                'Note - dtLnkUrl contains a single row for UP Menu Screen


                If _objDataSet.Tables.Count > 0 Then
                    Dim _drLnkUrl As DataRow


                    _drLnkUrl = _objDataSet.Tables(0).Rows(0)

                    _strPageHdnTxt = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(_drLnkUrl("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("AccessRights"), "String"))
                    _strLnkUrl = Trim(FnChkDBNull(_drLnkUrl("link"), "String"))
                    _srtMnuType = Trim(FnChkDBNull(_drLnkUrl("MnuType"), "String"))
                    If _srtMnuType = "M" Then
                        _strBtnFunction = _strLnkUrl
                    Else
                        _strBtnFunction = _strLnkUrl + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If

                    HdnPageQryStrVal.Value = _strPageHdnTxt
                    _drLnkUrl = Nothing
                    'Javascript call visual .net and javascript
                    'here function calls the javascript function
                    Dim jsBtnCall As String = "<SCRIPT language='javascript'>FnLinkUp('" + _strBtnFunction + "')</SCRIPT>"
                    RegisterStartupScript("UpMenu", jsBtnCall)

                End If



            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     This hook procedure of Built-in function is called immediately
        '''     before the Close toolbar button event is processed.
        ''' </summary>
        ''' <remarks>
        '''     This hook procedure of Built-in function is called immediately
        '''     before the Close toolbar button event is processed.
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcBtnClose()
            Try
                Dim _objDataSet As DataSet = New DataSet
                Dim _strLnkUrl As String
                Dim _srtMnuType As String
                Dim _strBtnFunction As String
                Dim _strPageHdnTxt As String

                _objDataSet = ObjOmMgr.FnGetTopMenuDetl( _
                                         FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                         FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
                'Return Value - Dataset contains Datatable
                '                        - dtLnkUrl(Urlname)
                'Note - dtLnkUrl contains a single row for UP Menu Screen


                If _objDataSet.Tables.Count > 0 Then
                    Dim _drLnkUrl As DataRow


                    _drLnkUrl = _objDataSet.Tables(0).Rows(0)

                    _strPageHdnTxt = HdnPageQryStrVal.Value
                    HdnPageQryStrVal.Value = Trim(FnChkDBNull(_drLnkUrl("MId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("ScrId"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("MenuPath"), "String")) + "|"
                    HdnPageQryStrVal.Value += Trim(FnChkDBNull(_drLnkUrl("AccessRights"), "String"))
                    _strLnkUrl = Trim(FnChkDBNull(_drLnkUrl("link"), "String"))
                    _srtMnuType = Trim(FnChkDBNull(_drLnkUrl("MnuType"), "String"))
                    If _srtMnuType = "M" Then
                        _strBtnFunction = _strLnkUrl
                    Else
                        _strBtnFunction = _strLnkUrl + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                    End If
                    HdnPageQryStrVal.Value = _strPageHdnTxt
                    _drLnkUrl = Nothing
                    'here function calls the javascript function
                    Dim jsBtnCall As String = "<SCRIPT language='javascript'>FnLinkUp('" + _strBtnFunction + "')</SCRIPT>"
                    RegisterStartupScript("CloseMenu", jsBtnCall)

                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Assigns ColnEntVar values into Storage.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub AsgnEntColintoStorage()
            Try
                '-> Removing Storage
                Dim strScreenID As String

                strScreenID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScreenID + "EntColl") Is Nothing Then
                    Session.Add(strScreenID + "EntColl", ColnEntVar)
                Else
                    Session(strScreenID + "EntColl") = ColnEntVar
                End If

            Catch Ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Gets ColnEntVar values from Storage, and assigns to ColnEntVar.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub GetEntColFrmStorage()
            Try
                Dim strScreenID As String
                strScreenID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not Session(strScreenID + "EntColl") Is Nothing Then
                    ColnEntVar = Session(strScreenID + "EntColl")
                Else
                    procInitEntVar()
                End If
            Catch Ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Assigns dsFlds into Session.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub AsgnDsfldsintoSession()
            Try
                'Remove Storage Value
                Dim strScreenID As String
                strScreenID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Session(strScreenID + "Dsflds") Is Nothing Then
                    Session.Add(strScreenID + "Dsflds", dsFlds)
                Else
                    Session(strScreenID + "Dsflds") = dsFlds
                End If
            Catch Ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Gets dsFlds from Storage, and assigns to dsFlds.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub GetDsfldsFrmSession()
            Try
                Dim strScreenID As String
                strScreenID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                If Not Session(strScreenID + "Dsflds") Is Nothing Then
                    dsFlds = Session(strScreenID + "Dsflds")

                End If
            Catch Ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Initialises all session variables regarding the current run of the screen.
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcRefreshSessions()
            Try
                If Not IsNothing(Session("evUsrBrwLang")) Then
                    strlang = Session("evUsrBrwLang")
                Else
                    strlang = Session("evBrDefLangId")
                End If

                tdBusDt.InnerText = Session("evBusnsDt")
                sbDatePnl.InnerText = Now.Date
                ''--> Changes Req. for Browser Back Button Fresolve
                FnRecModifyStatus(False)

                StrScrType = Request.QueryString("SCRTYP")
                ''--> Determine Screen Display Type

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' </summary>
        ''' <remarks></remarks>
        ''' <history>
        ''' 	27/4/2005	Created
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcAsgnEntValues()
            Try
                HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
                HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
                LBLCmpName.Text = Session("evCmpName")
                tdPrdDesc.InnerText = Session("evPrdDesc")
                sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes f action
        ''' </summary>
        ''' <remarks>
        '''     Processes f action that involves partial save and screen clear
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code   
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcDraftAction() 'f
            Try

                Dim _strMode As Object

                _strMode = FnSaveValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("F", True)
                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes h action
        ''' </summary>
        ''' <remarks>
        '''     Processes h action that involves getting history of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcGetHistoryAction()
            Try
                Dim _strMode As Object

                _strMode = FnGetHistoryValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    ' Display or Clear non key screen
                    ' Display Non Key Fields
                    FnShowNonKeyFlds(False, True)

                    ' Enable Toolbar controls
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")

                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes h action
        ''' </summary>
        ''' <remarks>
        '''     Processes h action that involves getting draft of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcGetDraftAction()
            Try
                Dim _strMode As Object

                _strMode = FnGetDraftValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    ' Display or Clear non key screen
                    FnShowNonKeyFlds(True, True)

                    ' Enable Toolbar controls
                    FnEnableBtnCtls(True)

                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes u action
        ''' </summary>
        ''' <remarks>
        '''     Processes u action that involves getting Unauthorised of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcGetUnauthorised()

            Try
                Dim _strMode As Object

                _strMode = FnGetUnauthorised()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    ' Display or Clear non key screen
                    FnShowNonKeyFlds(False, False)

                    ' Disable Key Screen Controls
                    FnEnableKeyCtls(False)

                    ' Disable Sub Key Screen Controls
                    FnEnableSubKeyCtls(False)

                    ' Enable Toolbar controls
                    FnEnableBtnCtls(True)

                    SetFocus("txtGetIt")

                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try

        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes a action
        ''' </summary>
        ''' <remarks>
        '''     Processes a action that involves approval of the values
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcApprovalAction() 'a
            Try
                Dim _strMode As Object

                _strMode = FnSaveValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("AP", True)
                End If


            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes r action
        ''' </summary>
        ''' <remarks>
        '''     Processes r action that involves rejection of the authorisation
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcRejectAction() 'r
            Try
                Dim _strMode As Object

                _strMode = FnSaveValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("R", True)
                End If


            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes c action
        ''' </summary>
        ''' <remarks>
        '''     Processes c action that involves Confirming the values
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcConfirmAction()

            Dim strMsgLogNo() As String
            Dim strMegStr As String

            Try
                Dim _strMode As Object

                _strMode = FnSaveValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else

                    'Suppress message log result and page component object error message result
                    strMsgLogNo = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)


                    If strMsgLogNo(0) <> "NO" Then
                        strMegStr = strMsgLogNo(1).ToString
                        StrRtnErrMsg = StrRtnErrMsg.Replace(strMegStr, strMegStr + " - LS AS Reference No :" + strMsgLogNo(0).ToString)
                    End If

                    FnRetriveFromDs()

                    'Dyn_Toolbar]
                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    ' Flags for clearing the key and non key fields
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("CN", True)
                End If


            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub


        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes e action
        ''' </summary>
        ''' <remarks>
        '''     Processes e action that involves Execute of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcExecuteAction() 'e
            Try
                Dim _strMode As Object

                _strMode = FnExecuteValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("E", True)
                End If
            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes p action
        ''' </summary>
        ''' <remarks>
        '''     Processes p action that involves Printing of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   26 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcPrintAction() 'p
            Try
                Dim _strMode As Object
                _strMode = FnPrintValues()
                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Else
                    Dim _drLnkUrl As DataRow
                    _drLnkUrl = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(_drLnkUrl("URL"))
                    _drLnkUrl = Nothing
                    FnFocusToFirstCtl()
                End If
            Catch Ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Processes d action
        ''' </summary>
        ''' <remarks>
        '''     Processes d action that involves Deleting of the entity
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' <revisionList>
        ''' ----------------------------------------------------------------------------
        ''' Revision:   23 Dec 2005   Added Error Tracing Code
        ''' </revisionList>
        ''' -----------------------------------------------------------------------------
        Private Sub ProcDeleteAction() 'd
            Try
                Dim _strMode As Object

                _strMode = FnDeleteValues()

                If _strMode <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)

                Else

                    FnRetriveFromDs()

                    'tool bar change list
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                    HdnErrMsgTxt.Value = "-1"

                    FnShowMsgPage("D", True)

                End If

            Catch ex As Exception
                ''--> Performing Conditional Exception
                Throw
            End Try
        End Sub

#End Region
    End Class
End Namespace
