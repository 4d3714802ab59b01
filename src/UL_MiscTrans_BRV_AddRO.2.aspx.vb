#Region " Imports "

Imports System
Imports System.ComponentModel

Imports System.Web
Imports System.Web.UI

Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.Security
Imports Microsoft.VisualBasic
Imports System.Web.mail
Imports System.Math

Imports Resources.WebResources
Imports TTUShared.CommFun
Imports TTUShared
Imports OMS.OM
Imports OMS
Imports OMS.OMS_MGR_IMP
Imports Microsoft


#End Region 'Imports

Namespace WELNONO
Partial Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page

#Region "Methods"


    ' **************************************************************************************************
    ' Procedure:            procInitEntVar()
    ' Parameters:           none
    ' Returns:              none
    ' Description:          This procedure initialises the COLLECTION OBJECT
    '                       of entity variables.
    ' ***************************************************************************************************
    Private Sub procInitEntVar()

        Try

            'REDIM ColnEntVar
            ReDim ColnEntVar(23)

            'EV - User ID
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")  'VALUE
            ColnEntVar(0).Add("evUsrId", "NAME")                'KEY

            'EV - User Job Role
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            'EV - User Login date
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            'EV - User Login time
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            'EV - Menu ID
            ColnEntVar(4) = New Collection
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            'EV - Screen ID
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            'EV - Operation Tag
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            'EV - Rec Status tag
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            'EV - Task Name
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            'EV - User's Branch Code
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            'EV - User's Branch Name
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            'EV - Current Business Date
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            'EV - Current Branch Country
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            'EV - User's Branch Lang Code
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            'EV - User's Access rights
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            'EV - System Date Time
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            'EV - User Browser Language
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")


            'EV - Unique ID for inserting records for this session
            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")


            'EV - Org Specific Value 
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            'EV - Org Session Value 
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            'EV - Company Name
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")


            'EV - Record modified status
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            'EV - ModifiedBy
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            'EV - ModifiedDate
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcBtnUp
    ' Description:          Selects the Menu hierarchy to execute the Parent Menu Chunk
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcBtnUp()
        Dim odataset As New DataSet
        Dim strMenuPath As String
        Dim objRow As DataRow
        Dim strMnuType As String
        Dim strSearchText, strMnuTlName As String
        Dim HdnPageQryStrValTemp As String
        Try
            strSearchText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString()
            odataset = ObjOmMgr.FnGetUpMenuDetl(strSearchText, _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                    Session("evUsrId"), _
                    Session("evJobRole"))
            If odataset.Tables.Count > 0 Then
                objRow = odataset.Tables(0).Rows(0)
                HdnPageQryStrValTemp = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(objRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("AccessRights"), "String").Trim()

                strMenuPath = FnChkDBNull(objRow("link"), "String").Trim()
                strMnuType = FnChkDBNull(objRow("MnuType"), "String").Trim()

                If strMnuType = "M" Then
                    strMnuTlName = strMenuPath
                Else
                    strMnuTlName = strMenuPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" _
                    & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = HdnPageQryStrValTemp
                objRow = Nothing
                Dim strUpMenvar As String
                strUpMenvar = "<SCRIPT language='javascript'>FnLinkUp('" & strMnuTlName & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strUpMenvar)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcBtnClose()
    ' Description:          Selects the Menu hierarchy to execute the Top Parent Menu Chunk
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcBtnClose()
        Dim odataset As New DataSet
        Dim strMenuPath As String
        Dim objRow As DataRow
        Dim strMnuType As String
        Dim strSearchText, strMnuTlName As String
        Dim HdnPageQryStrValTemp As String
        Try
            strSearchText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString()
            odataset = ObjOmMgr.FnGetTopMenuDetl(strSearchText, _
                    FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
                    Session("evUsrId"), _
                    Session("evJobRole"))
            If odataset.Tables.Count > 0 Then
                objRow = odataset.Tables(0).Rows(0)
                HdnPageQryStrValTemp = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(objRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objRow("AccessRights"), "String").Trim()

                strMenuPath = FnChkDBNull(objRow("link"), "String").Trim()
                strMnuType = FnChkDBNull(objRow("MnuType"), "String").Trim()

                If strMnuType = "M" Then
                    strMnuTlName = strMenuPath
                Else
                    strMnuTlName = strMenuPath & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" _
                    & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
                End If
                HdnPageQryStrVal.Value = HdnPageQryStrValTemp
                objRow = Nothing
                Dim strClosevar As String
                strClosevar = "<SCRIPT language='javascript'>FnLinkUp('" & strMnuTlName & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strClosevar)
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            AsgnEntColintoStorage
    ' Parameters:           none
    ' Returns:              Collection Object  
    ' Description:          This procedure places the Entity variables Collection Object
    '                       into Session.                       
    ' **************************************************************************************************
    Private Sub AsgnEntColintoStorage()

        Dim StrSesnEntColl As String

        Try
            StrSesnEntColl = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrSesnEntColl & "EntColl") Is Nothing Then
                Session.Add(StrSesnEntColl & "EntColl", ColnEntVar)
            Else
                Session(StrSesnEntColl & "EntColl") = ColnEntVar
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            GetEntColFrmStorage
    ' Parameters:           none
    ' Returns:              Collection Object  
    ' Description:          This procedure gets the Entity variables Collection Object
    '                       from Session.                       
    ' **************************************************************************************************
    Private Sub GetEntColFrmStorage()

        Dim StrSesnEntColl As String

        Try
            StrSesnEntColl = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrSesnEntColl & "EntColl") Is Nothing Then
                ColnEntVar = Session(StrSesnEntColl & "EntColl")
            Else
                'EntVar Collection Object has to be created
                'since this is the first time

                procInitEntVar()

            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub


    ' **************************************************************************************************
    ' Procedure:            AsgnDsfldsintoSession
    ' Parameters:           none
    ' Returns:              Dataset 
    ' Description:          This procedure places the dsFlds Dataset
    '                       into Session.                       
    ' **************************************************************************************************
    Private Sub AsgnDsfldsintoSession()
        Dim StrSesndsFlds As String

        Try
            StrSesndsFlds = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(StrSesndsFlds & "Dsflds") Is Nothing Then
                Session.Add(StrSesndsFlds & "Dsflds", dsFlds)
            Else
                Session(StrSesndsFlds & "Dsflds") = dsFlds
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            GetDsfldsFrmSession
    ' Parameters:           none
    ' Returns:              Dataset 
    ' Description:          This procedure Fetches the dsFlds Dataset
    '                       from Session.                       
    ' **************************************************************************************************
    Private Sub GetDsfldsFrmSession()
        Dim StrSesndsFlds As String

        Try
            StrSesndsFlds = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrSesndsFlds & "Dsflds") Is Nothing Then
                dsFlds = Session(StrSesndsFlds & "Dsflds")
            End If

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcRefreshSessions
    ' Description:          This procedure refresh the session variable to avoid conflict on POSTBACK
    ' Returns:              None
    ' **************************************************************************************************
    Private Sub ProcRefreshSessions()
        Try
            'REFRESH THE USER'S SELECTED LANGUAGE I.E. REFRESH IF ANY POSTBACK HAPPENS
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strLang = Session("evUsrBrwLang")
            Else
                strLang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            sbDatePnl.InnerText = Now.Date

            FnRecModifyStatus(False)

            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcAsgnEntValues
    ' Description:          This procedure assigns the Hidden Menu ID and Screen ID to the Entity Variable
    ' Returns:              None
    ' **************************************************************************************************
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
            Throw
        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcDraftAction
    ' Parameters:           
    ' Description:          This procedure inserts the records that has been newly entered in the 
    '                       Entry fields by the user into the database table.
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcDraftAction()

        Dim strRetKeyVal As Object
        Try
            strRetKeyVal = FnSaveValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub

            End If

            FnRetriveFromDs()

            'Set the To Bar Change Prperty 
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("F", True)

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcGetHistoryAction
    ' Parameters:           
    ' Description:          This procedure retrieves History record on clicking Get
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcGetHistoryAction()

        Dim strRetKeyVal As Object

        Try
            strRetKeyVal = FnGetHistoryValues() 'Call the function to retrieve value from db

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            FnRetriveFromDs()

            'Set the To Bar Change Prperty 
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcGetDraftAction
    ' Parameters:           
    ' Description:          This is to get record with record status D
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcGetDraftAction()

        Dim strRetKeyVal As Object

        Try
            strRetKeyVal = FnGetDraftValues() 'Call the function to retrieve value from db

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            FnRetriveFromDs()

            'Set the To Bar Change Prperty 
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch ex As Exception

            Throw

        End Try

    End Sub

    Private Sub ProcGetUnauthorised()
        Dim strRetKeyVal As Object

        Try
            strRetKeyVal = FnGetUnauthorised() 'Call the function to retrieve value from db

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            FnRetriveFromDs()

            'Set the To Bar Change Prperty 
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)

            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")

        Catch ex As Exception

            Throw

        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcApprovalAction
    ' Parameters:           
    ' Description:          This procedure saves the approval of the selected record to the database.
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcApprovalAction()

        Dim strRetKeyVal As Object
        Try

            strRetKeyVal = FnSaveValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("AP", True)

        Catch ex As Exception

            Throw

        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcRejectAction
    ' Parameters:           
    ' Description:          This procedure updates the reject tag in the database. 
    '                       This procedure is called when the user clicks the 'YES' Button of confMsg page..
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcRejectAction()

        Dim strRetKeyVal As Object

        Try

            strRetKeyVal = FnSaveValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("R", True)

        Catch ex As Exception

            Throw

        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcConfirmAction
    ' Parameters:           none
    ' Description:          This procedure confirm the record being entered from entry fields.
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcConfirmAction()
        Dim strRetKeyVal As Object
        Dim arr() As String

        Dim strErrorMsg, strLSASRefNo As String


        Try

            strRetKeyVal = FnSaveValues()

            If strRetKeyVal <> "-1" Then

                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If
            'Start:Enable OFAC Filtering in Payment,Receipt and Misc Transaction 
            arr = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            If arr(0) <> "NO" Then
                strErrorMsg = arr(1).ToString()
                StrRtnErrMsg = StrRtnErrMsg.Replace(strErrorMsg, strErrorMsg & " - LS AS Reference No :" & arr(0).ToString())
            End If
            'End:Enable OFAC Filtering in Payment,Receipt and Misc Transaction 

            FnRetriveFromDs()

            'Set the To Bar Change Prperty 
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = True 'Set the flag to Clear the key fields after post back
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"

            FnShowMsgPage("CN", True)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcExecuteAction
    ' Parameters:           
    ' Description:          This procedure executes the Add/Modify/Remove action on the reocrd selected
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcExecuteAction()

        Dim strRetKeyVal As Object

        Try

            strRetKeyVal = FnExecuteValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            HdnErrMsgTxt.Value = "-1"

            FnShowMsgPage("E", True)

        Catch ex As Exception

            Throw

        End Try

    End Sub


    ' **************************************************************************************************
    ' Procedure:            ProcPrintAction
    ' Parameters:           
    ' Description:          Prints the record retrieved in the entry fields and shows it on a different page
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcPrintAction()

        Dim strRetKeyVal As Object

        Try
            strRetKeyVal = FnPrintValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If

            Dim drFindRow As DataRow
            drFindRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ProcGenerateRpt(drFindRow("URL"))
            drFindRow = Nothing
            FnFocusToFirstCtl()

        Catch ex As Exception

            Throw

        End Try

    End Sub

    ' **************************************************************************************************
    ' Procedure:            ProcDeleteAction
    ' Parameters:           
    ' Description:          This procedure deletes the record selected
    ' Returns:              Nothing / Error
    ' **************************************************************************************************
    Private Sub ProcDeleteAction()

        Dim strRetKeyVal As Object

        Try

            strRetKeyVal = FnDeleteValues()

            If strRetKeyVal <> "-1" Then
                FnShowMsgPage((ToolTxt.Value).Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            HdnErrMsgTxt.Value = "-1" 'Set this flag to identify the confirmation msg's origin
            FnShowMsgPage("D", True)

        Catch ex As Exception

            Throw

        End Try

    End Sub

#End Region

End Class
End Namespace
