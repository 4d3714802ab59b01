' Drives a bulk miscellaneous-transaction page: each toolbar action procedure calls a save, fetch,
' execute, print or delete helper and treats a return of "-1" as success, and any other value as
' failure, shown through FnShowMsgPage with the trimmed toolbar text. On success most actions
' reload controls from the dataset, prepend the action and "#" to HdnDynTlBrChange, and record in
' ViewState the ClrKeyFlds and ClrNonKeyFlds flags, which ProcClearAction later reads to decide
' what to clear. Positions 1 to 4 of HdnPageQryStrVal hold the menu id, screen id, menu path and
' the ACR value forwarded on redirect, and are read throughout. Client behaviour (focus, toolbar,
' report window, OM tasks) is emitted as startup scripts under fixed keys, while the child menu
' and captions are built from datasets and XML.
Imports System.ComponentModel
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTClasses

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Picks the language from evUsrBrwLang, falling back to the branch default, and stores the
    ''' SCRTYP query value that ProcMainPgOpenAction later forwards when it redirects.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Shows the server's current date, which can differ from the business date shown just
            ' above.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            StrScrType = Request.QueryString("SCRTYP")

        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAsgnEntValues()
        Try
            ' Copies hidden-field positions 1 to 3 into the menu id, screen id and menu path
            ' holders that the other procedures read.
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
    ''' <summary>
    ''' Draft save: on success both clear flags are set, so a following ProcClearAction empties key
    ''' and non-key controls alike, and HdnErrMsgTxt is set to "-1" before the "F" message is shown.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim RetVal

            RetVal = FnSaveValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' Prepends the current action so the latest one comes first; for example ToolTxt
                ' "A" and an existing value "X" give "A#X".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Unlike the draft and edit loads, the history load passes False as the first argument to
    ''' FnShowNonKeyFlds and then sends focus to txtGetIt; both clear flags are false, so the loaded
    ''' values survive a later clear.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim RetVal
            RetVal = FnGetHistoryValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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

    ''' <summary>
    ''' Same as the history load, but it shows non-key fields with True, True and sets no explicit
    ''' focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim RetVal
            RetVal = FnGetDraftValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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
    ''' Loads an unauthorised record and, after reload, disables key and sub-key controls while
    ''' keeping the buttons enabled, so the record can be acted on but not re-keyed.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim RetVal
            RetVal = FnGetUnauthorised()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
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

    ''' <summary>
    ''' Approval shares the save path and the clear-all flags with the draft save; only the message
    ''' code "AP" differs.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rejection follows the same save-and-clear sequence, reporting with code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim RetVal
            RetVal = FnSaveValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub


    Private Sub ProcConfirmAction()
        Try
            Dim rtVal As Boolean
            Dim RetVal
            ' The confirm path first saves; only when that succeeds does it build an XML request
            ' and pass it to FnLSASMSG.
            RetVal = FnSaveValues()

            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim RtnMsg() As String = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                'Check whether the length of the LS AS Ref no is greater than 0
                'The LS AS Ref no will be available only if the records have been passed
                'in the rule and the user have chosen  Log/Apprval/Send for confirm
                rtVal = Not RtnMsg(0) = "NO"
                ' The first element is either "NO" or a reference number, and the second is the
                ' message text to look for.
                If rtVal Then
                    'Display the LS AS Ref no if the Records have been passed for the rule
                    Dim strMsg = RtnMsg(1).ToString()
                    ' Replaces every occurrence of that text; for example with RtnMsg(1) "Saved"
                    ' and RtnMsg(0) "123", "Saved" becomes "Saved - LS AS Reference No :123".
                    StrRtnErrMsg = StrRtnErrMsg.Replace(strMsg, strMsg & " - LS AS Reference No :" & RtnMsg(0).ToString())
                End If
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Execute neither reloads controls nor changes the clear flags, so a later clear depends on
    ''' the flags left by the previous action.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim RetVal
            RetVal = FnExecuteValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub


    Private Sub ProcPrintAction()
        Try
            Dim RetVal

            RetVal = FnPrintValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' Reads the report URL from the first row of TBLCONTROLDEF; an empty table makes
                ' Rows(0) throw, and the error is rethrown.
                Dim objRow As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(objRow("URL"))
                objRow = Nothing

                FnFocusToFirstCtl()
            End If

        Catch
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Delete reloads controls but leaves the clear flags as the previous action set them.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim RetVal
            RetVal = FnDeleteValues()
            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Cancel resets the status bar text and the matching column values, hides the child menu, and
    ''' sets both clear flags so everything is emptied.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If (Not IsChildPage) Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' Removes the per-screen toolbar entry; for screen id "S1" the session key is
            ' "S1PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Consumes the flags set by the action procedures; a flag that was never set compares as not
    ''' True, so that group is left uncleared.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()

                If (Not IsChildPage) Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Skips the default focus when a "focus" script was already registered (for
                ' example by SetFocus), so that earlier focus request is kept.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If (Not IsChildPage) Then
                    FnClearParentFrmCtls()
                End If

                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcEditAction()
        Try
            Dim RetVal

            RetVal = FnRetValues()

            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' When the record has modifications, inserts "D|Y:P|Y:" after the action; ToolTxt
                ' "E" with an existing value "Z" gives "E#D|Y:P|Y:Z".
                If (FnRtnColValue("evRecModifiedStatus") = "Y") Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y:P|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' Runs after the buttons are enabled, so with HDNDisableAll "Y" the record stays
                ' viewable through the buttons while main and sub controls are locked.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)

                End If

            End If
        Catch
            Throw
        End Try
    End Sub


    Private Sub ProcAddAction()
        Try
            Dim RetVal

            RetVal = FnRetValues()

            If (RetVal <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' Add empties the non-key controls before reloading, and sets only the non-key
                ' clear flag, so the entered key values survive a later clear.
                If (Not IsChildPage) Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()


                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrAcr As String
            Dim StrMenuPath As String
            ' Menu id, screen id, menu path and ACR come from hidden-field positions 1 to 4 and
            ' are forwarded as the MID, SCR, MPT and ACR query parameters.
            Dim strMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMenuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim chkcnt
            chkcnt = FnRetValues()
            If (chkcnt <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the open succeeded: "N" on failure, "Y" before the
                ' redirect.
                ViewState("DoLdCMenu") = "N"
            Else
                ' Entity values and dataset fields are stored before redirecting so the opened
                ' page can pick them up.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If (IsChildPage) Then
                    ' Passing False to Redirect does not end the response, so the rest of the page
                    ' lifecycle still runs; child pages add CHILD=YES.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & StrMenuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & strMnuId & "&SCR=" & strScrId & "&MPT=" & StrMenuPath & "&SCRTYP=" & StrScrType, False)
                End If
            End If

        Catch
            Throw

        End Try
    End Sub

    Private Sub ProcViewPgOpenAction()
        Try
            ' Forces the view action before the toolbar script is built, so the HdnDynTlBrChange
            ' prefix below is always "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            ' Main and sub controls are disabled while the buttons stay usable, giving a read-only
            ' view.
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw

        End Try
    End Sub

    Private Sub FnChangeToPreTBAction()
        Try

            Dim strTBScript As String
            Dim tmpScrType As String

            ' A stored ScrType wins; otherwise "Y" or "N" is chosen from blnHasChildPage, and the
            ' value goes both to HdnScrType and to the client toolbar calls.
            If (ViewState("ScrType") <> Nothing) Then
                tmpScrType = ViewState("ScrType")
            Else
                If (blnHasChildPage) Then
                    tmpScrType = "Y"
                Else
                    tmpScrType = "N"
                End If
            End If
            HdnScrType.Value = Trim(tmpScrType)
            strTBScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(tmpScrType) & "');objTB.fnChangeTBBtn('" & Trim(tmpScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strTBScript)

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Focuses the element only if it is not disabled on the client. The key "focus" means only the
    ''' first focus request in a response takes effect, since a repeated key is not registered
    ''' again; ProcClearAction checks this key.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps caller-supplied script text as is; the two keys let a default task and a normal task
    ''' both run in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional IsFromPB As Boolean = False)
        Try
            Dim strScript As String

            strScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strScript)
            Else
                RegisterStartupScript("DefaultOMTask", strScript)
            End If


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven columns on every TBLOMTASK row but keeps the rows; a table with zero rows is a
    ''' no-op. The dataset is passed ByRef but never reassigned.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim inti As Int32

            For inti = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim objRow As DataRow
                objRow = dsFlds.Tables("TBLOMTASK").Rows(inti)
                objRow("CTLID") = ""
                objRow("ENABLE") = ""
                objRow("VISIBLE") = ""
                objRow("READONLY") = ""
                objRow("ROWHIDE") = ""
                objRow("CLEARCTL") = ""
                objRow("FOCUSTOCTRL") = ""
                objRow = Nothing
            Next inti


        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' For each view row, strips the menu id prefix plus one separator character from Name, then
    ''' writes Value into the first PageCtlCaption beside the matching PageCtlName. For menu id
    ''' "M01" and Name "M01_AcctID", Mid starts at position 5 and yields "AcctID". Rows with no
    ''' matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim intCnt As Integer
            Dim intCaptn As Integer
            Dim strPath As String
            Dim objNodeList As System.Xml.XmlNodeList
            Dim objNode As System.Xml.XmlNode
            Dim strSuffixCaption As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)


            For intCnt = 0 To DView.Count - 1
                strPath = "DETAIL/Table[PageCtlName='" & Mid(DView(intCnt).Item("Name"), strSuffixCaption.Length + 2) & "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(strPath)

                If Not (IsNothing(objNode)) Then
                    objNodeList = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    If (objNodeList.Count > 0) Then
                        objNodeList.Item(0).InnerText = DView(intCnt).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub


    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim DsChildMnu As New DataSet
            Dim intCnt, intCnt2 As Integer
            Dim svrMapPath As String
            Dim strImgPath As String
            Dim strMnuId As String
            Dim strXMLString As String
            Dim doc As New XmlDocument

            ' The MID query parameter takes precedence over hidden-field position 1.
            If Not (Request.QueryString("MID") = "") Then
                strMnuId = Request.QueryString("MID")
            Else
                strMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument is built from user id, screen id, the formatted date and the time
            ' of day, so each call passes a different value.
            DsChildMnu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), StrToolTxt, Session("evUsrId"), strMnuId, Session("evJobRole"))

            DsChildMnu.DataSetName = "menubars"

            If DsChildMnu.Tables.Count > 0 Then
                DsChildMnu.Tables(0).TableName = "menus"
                ' A first column named "Exit" means there is no menu: it is hidden and nothing
                ' more is built.
                If DsChildMnu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If

            End If

            ' An empty second table also hides the menu. Otherwise the first two tables are linked
            ' on their first columns as a nested relation, which creates constraints, so an error
            ' on duplicate or orphaned keys is rethrown.
            If (DsChildMnu.Tables.Count > 1) Then
                If DsChildMnu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If

                DsChildMnu.Tables(1).TableName = "items"
                Dim datarel As New DataRelation("items", DsChildMnu.Tables(0).Columns(0), DsChildMnu.Tables(1).Columns(0), True)
                DsChildMnu.Relations.Add(datarel)
                datarel.Nested = True
            End If

            ' Renames tables 1 onward to "items1", "items2" and so on, replacing the "items" name
            ' given above. Each table's column 1 is linked to column 0 of the next, so three
            ' tables give menus, then items1 nested inside it, then items2 nested inside items1.
            For intCnt = 1 To DsChildMnu.Tables.Count - 1
                DsChildMnu.Tables(intCnt).TableName = "items" & intCnt
                If (intCnt + 1 <= DsChildMnu.Tables.Count - 1) Then
                    Dim datarel As New DataRelation("items" & intCnt, DsChildMnu.Tables(intCnt).Columns(1), DsChildMnu.Tables(intCnt + 1).Columns(0), True)
                    DsChildMnu.Relations.Add(datarel)
                    datarel.Nested = True
                End If
            Next

            strXMLString = DsChildMnu.GetXml()

            If (DsChildMnu.Tables.Count > 1) Then

                ' Collapses the numbered element names back to "items" so every nesting level uses
                ' the same tag; the closing ">" keeps "<items1>" from matching "<items10>".
                For intCnt = 1 To DsChildMnu.Tables.Count - 1
                    strXMLString = Replace(strXMLString, "<items" & intCnt & ">", "<items>")
                    strXMLString = Replace(strXMLString, "</items" & intCnt & ">", "</items>")
                Next

            End If
            ' With no tables the document is not loaded and Xml2 keeps its previous visibility.
            If DsChildMnu.Tables.Count > 0 Then
                doc.LoadXml(strXMLString)
                Xml2.Document = doc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Doubles backslashes so the path survives inside the single-quoted JavaScript string;
            ' "C:\r\a.pdf" becomes "C:\\r\\a.pdf".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strScript As String

            strScript = "<script language='javascript'>" & _
                        "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
                        "</script>"
            RegisterStartupScript("OpenReport", strScript)

        Catch
            Throw

        End Try
    End Sub

    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim strMnuID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each label gets FnAsgnCaptn's result from the XML, an English default, a control
            ' suffix and a resource read under "<menu id>_<suffix>" in strlang, which
            ' ProcRefreshSessions sets.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(strMnuID & "_PGCaption", strlang, "CAPTION"))
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strMnuID & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strMnuID & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strMnuID & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strMnuID & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strMnuID & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strMnuID & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strMnuID & "_TxnType", strlang, "CAPTION"))
            LCBOPreAdvpay.Text = FnAsgnCaptn(xmlDoc, "Prepayment/Advancepayment", "preadvpay", objTdll.FNReadResource(strMnuID & "_preadvpay", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strMnuID & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMnuID & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strMnuID & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strMnuID & "_CrAmt", strlang, "CAPTION"))

            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strMnuID & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(strMnuID & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try

    End Sub
End Class
End Namespace
