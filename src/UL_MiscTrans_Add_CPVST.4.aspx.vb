' Handles the outcome of each toolbar action on this page and builds the client-side pieces that
' go with it. Each action calls a helper whose result counts as success only when it equals "-1".
' On failure it shows a message page keyed by the current ToolTxt value. On success it reloads
' controls from the dataset, prefixes HdnDynTlBrChange with the action, and sets the ViewState
' flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction later reads. Other methods register
' startup scripts (focus, toolbar rebuild, report window, task-group script), build the nested
' child-menu XML shown in Xml2, and fill label captions from resources.
Imports WELNONO
Imports System.Xml
Imports System.Web.UI
Namespace WELNONO

Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

#Region "TaskAction Calls "
    ''' <summary>
    ''' Saves the record. On success the form is reloaded, then both field groups are marked for
    ''' clearing and a success message is shown under code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim Ret As Object

            Ret = FnSaveValues()

            ' Any return other than "-1" is a failure, and ToolTxt's trimmed value becomes the
            ' message code; the boolean passed is False on failure and True on success throughout
            ' this region.
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                ' The toolbar change string grows by prefixing, so ToolTxt "F" and an old value
                ' "X" give "F#X".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' True here makes the next ProcClearAction empty both key and non-key controls.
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
    ''' Loads history values. Unlike the save actions it exits early on failure and keeps all fields
    ''' (both clear flags False), then focuses txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim Ret As Object

            Ret = FnGetHistoryValues()
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ProcGetHistoryAction, except FnShowNonKeyFlds gets True as its first argument
    ''' and no focus script is registered.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim Ret As Object

            Ret = FnGetDraftValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Like the history load, but it also disables key and sub-key controls, so only the buttons
    ''' stay enabled.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim Ret As Object
            Ret = FnGetUnauthorised()
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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
    ''' <summary>
    ''' Same save-and-reset flow as ProcDraftAction; only the success message code differs ("AP").
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim Ret As Object

            Ret = FnSaveValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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
    ''' Same save-and-reset flow as ProcDraftAction, with success message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim Ret As Object

            Ret = FnSaveValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same save-and-reset flow as ProcDraftAction, with success message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim Ret As Object

            Ret = FnSaveValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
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
    ''' On success it neither reloads from the dataset, changes the toolbar string nor touches the
    ''' clear flags, so those keep their earlier values.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim Ret As Object

            Ret = FnExecuteValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' On success opens the report whose address is in the URL column of the first TBLCONTROLDEF
    ''' row; that row must exist when the print succeeds.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim Ret As Object
            Ret = FnPrintValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim rowloop As DataRow

                rowloop = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(CStr(rowloop.Item("URL")))
                rowloop = Nothing
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Leaves ClrKeyFlds and ClrNonKeyFlds as set by the previous action, so the following clear
    ''' behaves as that action decided.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim Ret As Object
            Ret = FnDeleteValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Resets the page fully. Parent-frame controls are cleared only when this is not a child page,
    ''' and the status-bar spans are blanked together with their matching ev* columns so that both
    ''' stay consistent.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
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
            ' The session key combines the screen value (element 2 of HdnPageQryStrVal) with
            ' "PrntTlBarAXN", so only this screen's saved toolbar action is dropped.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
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
    ''' Clears each field group only when its ViewState flag is True; an unset flag compares as
    ''' False, so that group is left alone.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Skips moving focus when a "focus" startup script is already registered, so a
                ' focus request made earlier in the request is kept.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then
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
    ''' <summary>
    ''' Loads the record for editing. When evRecModifiedStatus is "Y" an extra segment is inserted
    ''' after the "#", so ToolTxt "M" and an old value "abc" give "M#D|Y:P|Y:abc".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim Ret As Object

            Ret = FnRetValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                FnRetriveFromDs()
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:P|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                If HDNDisableAll.Value = "Y" Then 'Disable all in case List-Add was done in View screen
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads values for a new entry. Non-key controls are cleared before the reload, and the flags
    ''' keep key fields but mark non-key fields for the next clear.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim Ret As Object

            Ret = FnRetValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                If Not IsChildPage Then
                    FnClearParentFrmCtls()

                End If
                FnClearCtls()

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Reads elements 1 to 4 of HdnPageQryStrVal as menu, screen, title and ACR. It stores the
    ''' entity columns and the dataset before redirecting so that the opened page can reuse them.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim MnId As String
            Dim Ret As Object
            Dim ScrId As String
            Dim MpTitle As String
            Dim Acr As String

            MnId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            MpTitle = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Acr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Ret = FnRetValues()

            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the child menu should load: "N" after a failure, "Y"
                ' after a successful open.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Passing False to Response.Redirect does not end the response, so processing of
                ' the current request continues after this call.
                Response.Redirect(StrOpenPageName & "?ACR=" & Acr & "&MID=" & MnId & "&SCR=" & ScrId & "&MPT=" & MpTitle & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & Acr & "&MID=" & MnId & "&SCR=" & ScrId & "&MPT=" & MpTitle & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Forces the action to "V" before rebuilding the toolbar, then shows the fields with every
    ''' data control disabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Picks the toolbar type: ViewState ScrType if set, otherwise "Y" or "N" from blnHasChildPage.
    ''' A ScrType holding an empty string compares equal to Nothing and so falls back to the flag.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Dim StrScript As String
        Dim StrTBActionType As String

        Try
            If ViewState("ScrType") <> Nothing Then
                StrTBActionType = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    StrTBActionType = "Y"
                Else
                    StrTBActionType = "N"
                End If
            End If

            HdnScrType.Value = Trim(StrTBActionType)

            StrScript = "<SCRIPT language='javascript'>" + _
        "objTB.Build('" & Trim(StrTBActionType) & "')" + _
            ";objTB.fnChangeTBBtn('" & Trim(StrTBActionType) & "');" + _
            "</SCRIPT>"

            ' A second registration under the same key in one request is ignored by
            ' RegisterStartupScript, so the first toolbar script wins.
            RegisterStartupScript("ChangeToPreTBAction", StrScript)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The script focuses the element only when it is not disabled. It is registered under "focus",
    ''' the key ProcClearAction checks.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Dim StrScript As String
        Try
            StrScript = "<SCRIPT language='javascript'>" + _
            "if (document.getElementById('" & ctrl & "').disabled == false){" + _
            "document.getElementById('" & ctrl & "').focus()};" + _
            "</SCRIPT>"
            RegisterStartupScript("focus", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The given text must already be JavaScript. The two keys let a default task script and a
    ''' normal one both be emitted in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim StrScript As String
        Try
            StrScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven control columns in every TBLOMTASK row while keeping the rows; the table must
    ''' exist in dsFlds.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim LoopCnt As Integer
        Dim RowLoop As DataRow
        Try
            For LoopCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                RowLoop = dsFlds.Tables("TBLOMTASK").Rows(LoopCnt)
                RowLoop.Item("CTLID") = ""
                RowLoop.Item("ENABLE") = ""
                RowLoop.Item("VISIBLE") = ""
                RowLoop.Item("READONLY") = ""
                RowLoop.Item("ROWHIDE") = ""
                RowLoop.Item("CLEARCTL") = ""
                RowLoop.Item("FOCUSTOCTRL") = ""
                RowLoop = Nothing
            Next

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies each view row's Value into the PageCtlCaption beside the matching PageCtlName in the
    ''' XML. Rows with no matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim NodeList As XmlNodeList
        Dim node As XmlNode
        Dim LoopCntr As Integer
        Dim CtlName As String
        ' Despite its name, len holds the page value; only its length is used, to strip the prefix
        ' from each control name.
        Dim len As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            For LoopCntr = 0 To DView.Count - 1
                ' Mid from len.Length + 2 drops the page value plus one separator character, so
                ' page "ABC" and name "ABC_TxnType" give "TxnType".
                CtlName = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(LoopCntr).Item("Name"), len.Length + 2) & "']/PageCtlName"
                node = xmlDoc.SelectSingleNode(CtlName)
                If Not IsNothing(node) Then
                    NodeList = node.ParentNode.SelectNodes("PageCtlCaption")
                    If NodeList.Count > 0 Then
                        NodeList.Item(0).InnerText = CStr(DView.Item(LoopCntr).Item("Value"))
                    End If
                End If

            Next

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the child menu as nested XML. The first table becomes "menus"; each later table N
    ''' becomes "itemsN" and is nested under the previous one, so GetXml emits the levels inside one
    ''' another.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Dim obj_ds_Child As DataSet
        Dim dr_Child As DataRelation

        Dim intLastTblIdx As Integer
        Dim lRelCntr As Integer
        Dim MnId As String
        Dim strquery As String
        Dim xmlDoc As New System.Xml.XmlDocument()

        Try
            obj_ds_Child = New DataSet()
            ' The MID query-string value takes priority over element 1 of the page hidden value.
            If Not (Request.QueryString("MID") = "") Then
                MnId = Request.QueryString("MID")
            Else
                MnId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            obj_ds_Child = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), MnId, Session("evJobRole"))
            obj_ds_Child.DataSetName = "menubars"

            'get all tables of dsChild as child of ds tables
            If obj_ds_Child.Tables.Count > 0 Then
                obj_ds_Child.Tables(0).TableName = "menus"
                ' A first column named "Exit" means no child menu exists, so the menu is hidden
                ' and nothing is built.
                If obj_ds_Child.Tables(0).Columns(0).ColumnName = "Exit" Then
                    'No child menu is present for current page
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If obj_ds_Child.Tables.Count > 1 Then
                If obj_ds_Child.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                obj_ds_Child.Tables(1).TableName = "items"

                'create relation common column as menu id 
                dr_Child = New DataRelation("items", obj_ds_Child.Tables(0).Columns(0), obj_ds_Child.Tables(1).Columns(0), True)
                obj_ds_Child.Relations.Add(dr_Child)
                dr_Child.Nested = True


                'find no of lenght of extra tables except first(1) = req loop ( 2 tables -> 1 loop) 
            End If
            intLastTblIdx = obj_ds_Child.Tables.Count - 1
            ' Table 1 is renamed again here from "items" to "items1"; the relation keeps its name
            ' "items".
            For lRelCntr = 1 To intLastTblIdx
                obj_ds_Child.Tables(lRelCntr).TableName = "items" & lRelCntr

                If lRelCntr + 1 <= obj_ds_Child.Tables.Count - 1 Then
                    ' Each deeper level links column 1 of table N to column 0 of table N+1. With
                    ' three tables: menus to items1, then items1 to items2.
                    dr_Child = New DataRelation("items" & lRelCntr, obj_ds_Child.Tables(lRelCntr).Columns(1), obj_ds_Child.Tables(lRelCntr + 1).Columns(0), True)
                    obj_ds_Child.Relations.Add(dr_Child)
                    dr_Child.Nested = True
                End If
            Next

            strquery = obj_ds_Child.GetXml()
            'eliminate relation's tablename 
            If obj_ds_Child.Tables.Count > 1 Then
                intLastTblIdx = obj_ds_Child.Tables.Count - 1
                For lRelCntr = 1 To intLastTblIdx
                    ' The fourth argument of Replace is the start position, so every "<itemsN>"
                    ' tag is replaced, not only the first. Because the search text includes ">",
                    ' "<items1>" does not match "<items10>".
                    strquery = Replace(strquery, "<items" & lRelCntr & ">", "<items>", 1)
                    strquery = Replace(strquery, "</items" & lRelCntr & ">", "</items>", 1)
                Next
            End If

            ' With no tables the XML is never loaded, and Xml2 keeps whatever visibility it had
            ' before.
            If obj_ds_Child.Tables.Count > 0 Then
                xmlDoc.LoadXml(strquery)
                Xml2.Document = xmlDoc
                Xml2.Visible = True


            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report in a browser window named OpenReport, so repeated opens reuse that one
    ''' window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim Script As String
        Try
            ' Backslashes are doubled so they survive the JavaScript string literal; "a\b" becomes
            ' "a\\b".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Script = "<script language='javascript'>" + _
                "window.open('" + StrReportPath + "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" + _
                "</script>"

            RegisterStartupScript("OpenReport", Script)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fills every label caption by calling FnAsgnCaptn with an English default, the XML tag name
    ''' and a resource looked up as PageName_tag. Only the page caption has no default, so its empty
    ''' result falls back to the product name from ObjDAL.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim PageName As String
        Dim Val As String
        Try
            PageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Val = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(PageName & "_PGCaption", strlang, "CAPTION"))
            If Val = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(PageName)
            Else
                LTXTPGCaption.Text = Val
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(PageName & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(PageName & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(PageName & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(PageName & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(PageName & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(PageName & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(PageName & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(PageName & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(PageName & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(PageName & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(PageName & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(PageName & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(PageName & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
#End Region
End Class
End Namespace
