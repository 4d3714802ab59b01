' Handles the toolbar actions of a page partial class. Each action calls a value function and
' treats a return of "-1" as success; any other code shows the message page for the current
' ToolTxt action. On success, most actions reload the page from the dataset. They also prepend
' "ToolTxt#" to HdnDynTlBrChange and set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which
' ProcClearAction reads later. Client behaviour such as focus, toolbar rebuild, report window and
' task scripts is emitted as startup scripts registered under fixed keys. The last helpers copy
' localised captions into the page labels and into an XML document.
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW

Namespace WELNONO
Partial Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Fetches unauthorised data and shows it read-only. Key, sub-key and non-key controls stay
    ''' disabled and only the buttons are enabled. Both clear flags are set False, so a later
    ''' ProcClearAction keeps every field.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim objScrCode As Object
            objScrCode = FnGetUnauthorised()

            ' The code is compared against the string "-1", so a numeric -1 is compared after
            ' late-bound conversion.
            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else

                FnRetriveFromDs()

                ' Puts the current action code in front of the existing toolbar state with a "#"
                ' separator. For example, ToolTxt "A" and an existing "X" give "A#X".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False)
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
    ''' Approve, reject and confirm share one pattern and differ only in the message code passed to
    ''' FnShowMsgPage: "AP", "R" or "CN". All three set both clear flags True, so the next
    ''' ProcClearAction empties key and non-key fields.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnSaveValues()

            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                ' HdnErrMsgTxt is set to "-1" before the message page is shown, the same value
                ' used as the success code.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Try
            Dim objScrCode As Object
            objScrCode = FnSaveValues()
            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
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

    Private Sub ProcConfirmAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnSaveValues()

            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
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
    ''' Unlike the save actions, execute does not reload from the dataset, touch HdnDynTlBrChange or
    ''' change the clear flags. It only reports success with code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try

            Dim strRetScrCd As String
            strRetScrCd = FnExecuteValues()

            If strRetScrCd <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success, opens the report whose address sits in the URL column of the first TBLCONTROLDEF
    ''' row, so that table must hold at least one row. Focus then returns to the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnPrintValues()

            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else
                Dim drFlds As DataRow
                drFlds = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

                ProcGenerateRpt(CStr(drFlds.Item("URL")))

                drFlds = Nothing

                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Delete reloads the dataset and shows message "D", but it leaves both clear flags at their
    ''' earlier values.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnDeleteValues()
            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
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
    ''' Resets the whole page. Parent-frame controls are cleared only when this is not a child page.
    ''' The status bar text and the matching ev column values are blanked.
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


            FnChangeColValues("evRecStatus", "") ' to clear record status on canncel
            FnChangeColValues("evRecModifiedStatus", "") ' to clear record status on canncel
            FnChangeColValues("evModifiedBy", "") ' to clear modified by deatils on cancel
            FnChangeColValues("evModifiedDate", "") ' to clear modified date details on cancel

            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True

            ViewState("FocusToCtrl") = Nothing

            ' The session key is the second part of HdnPageQryStrVal followed by "PrntTlBarAXN",
            ' so each screen keeps its own entry.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing 'when tbCancel then clear Text in Session

            ' Restores the task script saved at page load and registers it again under the
            ' "DefaultOMTask" key, because the True argument selects that key.
            ViewState!OMTaskGroup = ViewState!DefaultOMTask 'default OMTask From PageLoad

            If ViewState!OMTaskGroup <> Nothing Then
                ProcRegStartOMTask(ViewState!OMTaskGroup, True)
            End If

            FnChangeColValues("evTaskName", "")

            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)


        Catch
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Reads the flags left by the last action. Key fields are cleared only when ClrKeyFlds is
    ''' True, and non-key fields only when ClrNonKeyFlds is True. The dataset is cleared in every
    ''' case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()

                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' If SetFocus already registered a "focus" script in this request, that focus is
                ' kept and the first-control focus is skipped.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If

            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record for editing and enables the non-key fields and buttons. Both clear flags are
    ''' False, so the loaded values survive a clear.
    ''' </summary>
    Private Sub ProcEditAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnRetValues()

            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
            Else

                FnRetriveFromDs()

                ' When the record's modified status is "Y", the segment "D|Y:" is inserted after
                ' the "#". For example, ToolTxt "M" and existing "X" give "M#D|Y:X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + "D|" + "Y" + ":" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If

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
    ''' Add clears the non-key controls before reloading from the dataset. ClrKeyFlds is False and
    ''' ClrNonKeyFlds is True, so a later clear keeps the entered keys but empties everything else.
    ''' </summary>
    Private Sub ProcAddAction()
        Try

            Dim objScrCode As Object
            objScrCode = FnRetValues()
            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                Exit Sub
            End If

            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If

            FnClearCtls()
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True

            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Parts 1 to 4 of HdnPageQryStrVal become the MID, SCR, MPT and ACR query values of the
    ''' redirect. CHILD=YES is appended only for child pages.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim StrSCode As String
            Dim StrScr As String
            Dim StrPType As String
            Dim StrAcr As String
            Dim objScrCode As Object

            StrSCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrPType = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            objScrCode = FnRetValues()

            If objScrCode <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim)
                ' DoLdCMenu is "N" when loading fails and is set to "Y" only after the entity
                ' columns and dataset fields have been stored for the target page.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"
            If IsChildPage = True Then
                ' Passing False to Redirect lets the request finish normally instead of aborting
                ' the thread.
                Response.Redirect(StrOpenPageName + "?ACR=" + StrAcr + "&MID=" + StrSCode + "&SCR=" + StrScr + "&MPT=" + StrPType + "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + StrAcr + "&MID=" + StrSCode + "&SCR=" + StrScr + "&MPT=" + StrPType, False)
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the view action "V", rebuilds the toolbar for the screen type and shows all fields
    ''' with their controls disabled. Only the buttons stay enabled.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt") 'Setting focus on OMCaption control
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Screen type comes from ViewState when present. Otherwise it is "Y" when blnHasChildPage is
    ''' True and "N" when it is not. The trimmed value goes both to HdnScrType and to the client
    ''' toolbar calls objTB.Build and fnChangeTBBtn.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            Dim StrScrType As String

            If ViewState("ScrType") <> Nothing Then
                StrScrType = CStr(ViewState("ScrType"))
            Else
                If blnHasChildPage = True Then
                    StrScrType = "Y"
                Else
                    StrScrType = "N"
                End If
            End If

            HdnScrType.Value = Trim(StrScrType)

            StrScript = "<SCRIPT language='javascript'>" & "objTB.Build('" & Trim(StrScrType) & "');" & "objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');" & "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Focuses the element only if it is not disabled on the client. The script is registered under
    ''' the "focus" key, which ProcClearAction checks before it sets its own focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrScript As String
            StrScript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};<" & "/SCRIPT>"
            RegisterStartupScript("focus", StrScript)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The task group text is inserted as the script body unchanged. Two separate keys let a
    ''' page-load default and an action task be registered in the same request without one
    ''' displacing the other.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrScript As String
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
    ''' Blanks the seven control columns of every TBLOMTASK row but keeps the rows themselves. An
    ''' empty table is left as it is.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim cntTask As Integer
            Dim drcpy As DataRow
            For cntTask = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1

                drcpy = dsFlds.Tables("TBLOMTASK").Rows(cntTask)
                drcpy("CTLID") = ""
                drcpy("ENABLE") = ""
                drcpy("VISIBLE") = ""
                drcpy("READONLY") = ""
                drcpy("ROWHIDE") = ""
                drcpy("CLEARCTL") = ""
                drcpy("FOCUSTOCTRL") = ""
                drcpy = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each view row's Name holds the language prefix plus one separator character before the
    ''' control name. Mid from position strlang.Length + 2 removes both, so with strlang "EN" the
    ''' name "EN_BrID" becomes "BrID". That name selects the matching Table node, whose first
    ''' PageCtlCaption sibling receives the row's Value. Names with no matching node, or with no
    ''' caption element, are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim cntrow As Integer
        Dim NodeName As String
        Try
            For cntrow = 0 To DView.Count - 1
                NodeName = "DETAIL/Table[PageCtlName='" & Mid(CStr(DView(cntrow).Item("Name")), strlang.Length + 2) & "']/PageCtlName"
                Dim PageCtlNode As XmlNode
                Dim PageCtlCapNodes As XmlNodeList
                PageCtlNode = xmlDoc.SelectSingleNode(NodeName)
                If Not IsNothing(PageCtlNode) Then
                    PageCtlCapNodes = PageCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If PageCtlCapNodes.Count > 0 Then
                        PageCtlCapNodes.Item(0).InnerText = CStr(DView(cntrow).Item("Value"))
                    End If
                End If
            Next
        Catch
            Throw
        End Try

    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so they survive inside the JavaScript string literal. A path
            ' "a\b" is written as 'a\\b', which the browser reads back as a\b.
            StrReportPath = StrReportPath.Replace("\", "\\")

            Dim strScript As String

            strScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each label caption is looked up with the resource key "screen code + _ + control suffix",
    ''' with the screen code taken from part 1 of HdnPageQryStrVal. The English text is passed
    ''' alongside the XML document and that resource lookup.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrScode As String
            StrScode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Ready for EOD", "PGCaption", objTdll.FNReadResource(StrScode + "_PGCaption", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrScode + "_BrID", strlang, "CAPTION"))
            LLBLBusnsDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnsDt", objTdll.FNReadResource(StrScode + "_BusnsDt", strlang, "CAPTION"))
            LCBOFreq.Text = FnAsgnCaptn(xmlDoc, "Frequency", "Freq", objTdll.FNReadResource(StrScode + "_Freq", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
