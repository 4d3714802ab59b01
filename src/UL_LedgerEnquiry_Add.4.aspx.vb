' Drives a ledger enquiry page's toolbar actions and its browser-side behaviour. The cancel, add,
' edit and view routines each set the ViewState flags ClrKeyFlds and ClrNonKeyFlds.
' ProcClearAction later reads those flags to decide whether key fields, non-key fields or both are
' emptied, so every action leaves its own clearing policy for the next clear. Browser effects are
' emitted as script blocks through RegisterStartupScript under fixed keys, and ProcClearAction
' checks the "focus" key so that an earlier focus request is kept. Captions come from an XML
' document combined with resource lookups keyed by the page prefix.
#Region "Imports"

Imports WELNONO.COMMON
Imports System.Xml
Imports System.Data.SqlClient

#End Region


Namespace WELNONO

    Partial Class UL_LedgerEnquiry_Add
        Inherits System.Web.UI.Page

#Region "Local Variables Declarations"

#End Region

#Region "BS Control Declaration"

#End Region


#Region "CancelAction"

        ''' <summary>
        ''' Returns the form to its starting state. Parent-frame controls are cleared only when this
        ''' is not a child page. The status labels and their matching columns are blanked. Both
        ''' clear flags are set True so that the next ProcClearAction empties every field.
        ''' </summary>
        Private Sub ProcCancelAction()
            Try
                If Not IsChildPage Then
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
                ' Drops the stored parent toolbar action for this page; the session key is the
                ' second value taken from HdnPageQryStrVal followed by "PrntTlBarAXN".
                Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing

                ' Restores the default task group; when one exists, its script is registered under
                ' the "DefaultOMTask" key rather than "OMTask".
                ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
                If ViewState("OMTaskGroup") <> Nothing Then
                    ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
                End If
                FnChangeColValues("evTaskName", "", False)

                ' Clearing runs after the flags and task script are set; FnShowNonKeyFlds gets
                ' False as its first argument here, while add, edit and view pass True.
                FnClearCtls()
                FnClearDataset()
                FnClearKeyCtls()
                FnShowNonKeyFlds(False, True)
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "ClearAction"

        ''' <summary>
        ''' Clears according to the flags left by the previous action: both groups after cancel,
        ''' only non-key controls after add, and neither after edit or view. A flag that was never
        ''' set compares as False, so it clears nothing. The dataset is cleared in every case. Focus
        ''' moves only when no "focus" startup script is registered yet.
        ''' </summary>
        Private Sub ProcClearAction()
            Try
                If ViewState("ClrKeyFlds") = True Then
                    FnClearKeyCtls()
                    If Not IsChildPage Then
                        FnClearParentFrmKeyCtls()
                    End If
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
                FnClearDataset()
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "EditAction"

        ''' <summary>
        ''' Edit continues only when FnRetValues yields "-1"; any other result shows a message page
        ''' for the current toolbar code and stops. After loading, both clear flags are False, so a
        ''' later clear keeps the loaded record.
        ''' </summary>
        Private Sub ProcEditAction()
            Try
                Dim objStr As Object
                objStr = FnRetValues()
                If objStr <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If

                FnRetriveFromDs()
                ' The toolbar change string is prefixed with the action code and "#", plus "D|Y:"
                ' when evRecModifiedStatus is "Y". For example, ToolTxt "E" and an existing value
                ' "X" give "E#D|Y:X", and otherwise "E#X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#D|Y:" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "AddAction"

        ''' <summary>
        ''' Add uses the same "-1" gate as edit. Controls are cleared before loading from the
        ''' dataset, and ClrNonKeyFlds stays True so a following clear empties the non-key fields
        ''' but keeps the key fields.
        ''' </summary>
        Private Sub ProcAddAction()

            Try
                Dim objStr As Object
                objStr = FnRetValues()
                If objStr <> "-1" Then
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                    Exit Sub
                End If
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
            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "MainPageOpenAction"

        Private Sub ProcMainPgOpenAction()

            Try
                FnTTSelView()

            Catch
                Throw
            End Try
        End Sub

#End Region

#Region "ViewPageOpenAction"

        ''' <summary>
        ''' Forces ToolTxt to "V" before rebuilding the toolbar so the script sees view mode. Input
        ''' and sub controls are disabled while buttons stay enabled, and focus is requested on
        ''' txtGetIt.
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

#End Region

#Region "User Defined Procedures"

        ''' <summary>
        ''' Chooses the toolbar screen type. A value stored in ViewState("ScrType") takes priority;
        ''' otherwise the type is "Y" when blnHasChildPage is set and "N" when it is not. The same
        ''' value goes to HdnScrType and to both objTB calls in a single startup script.
        ''' </summary>
        Private Sub FnChangeToPreTBAction()
            Try
                Dim stscript, strScrType As String


                ' In VB string comparison an empty ScrType equals Nothing, so an empty value also
                ' falls through to the child-page test.
                If ViewState("ScrType") <> Nothing Then

                    strScrType = ViewState("ScrType")

                ElseIf blnHasChildPage Then

                    strScrType = "Y"

                Else
                    strScrType = "N"
                End If

                HdnScrType.Value = Trim(strScrType)
                stscript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strScrType) & "');objTB.fnChangeTBBtn('" & Trim(strScrType) & "');</SCRIPT>"
                RegisterStartupScript("ChangeToPreTBAction", stscript)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The script focuses the element only if it is not disabled. It is registered under the
        ''' "focus" key, which ProcClearAction checks before requesting its own focus.
        ''' </summary>
        Private Sub SetFocus(ByVal ctrl As String)
            Try
                Dim stscript As String
                stscript = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
                RegisterStartupScript("focus", stscript)
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' strTaskGroup must already be JavaScript; it is only wrapped in script tags. Because the
        ''' key depends on IsFromPB, a default task and a normal task can both be emitted in one
        ''' response.
        ''' </summary>
        Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
            Try
                Dim stscript As String
                stscript = "<SCRIPT language='javascript'>" + strTaskGroup + "</SCRIPT>"
                If Not IsFromPB Then
                    RegisterStartupScript("OMTask", stscript)
                Else
                    RegisterStartupScript("DefaultOMTask", stscript)
                End If
            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Blanks the control-state columns of every TBLOMTASK row without removing any rows;
        ''' dsFlds must contain that table with these columns.
        ''' </summary>
        Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

            Try
                Dim ind As Integer
                For ind = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                    With dsFlds.Tables("TBLOMTASK").Rows(ind)
                        .Item("CTLID") = ""
                        .Item("ENABLE") = ""
                        .Item("VISIBLE") = ""
                        .Item("READONLY") = ""
                        .Item("ROWHIDE") = ""
                        .Item("CLEARCTL") = ""
                        .Item("FOCUSTOCTRL") = ""
                    End With
                Next

            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Each DataView row's Name loses the page prefix plus one more character: prefix "AB" and
        ''' Name "AB_TxtX" give "TxtX". The first PageCtlCaption under the matching DETAIL/Table
        ''' node receives the row's Value, and rows without a matching node are skipped.
        ''' </summary>
        Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
            Dim StrPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Try

                Dim intLp As Integer
                Dim StrXmlCtlID As String
                Dim NodCtlID As XmlNode
                Dim NodCaption As XmlNodeList

                For intLp = 0 To DView.Count - 1
                    StrXmlCtlID = "DETAIL/Table[PageCtlName='" & Mid(DView(intLp).Item("Name"), StrPrefix.Length + 2) & "']/PageCtlName"

                    NodCtlID = xmlDoc.SelectSingleNode(StrXmlCtlID)
                    If Not IsNothing(NodCtlID) Then
                        NodCaption = NodCtlID.ParentNode.SelectNodes("PageCtlCaption")
                        If NodCaption.Count > 0 Then NodCaption.Item(0).InnerText = DView(intLp).Item("Value")
                    End If

                Next

            Catch
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Backslashes are doubled so the path survives inside the single-quoted JavaScript
        ''' literal; the popup is named OpenReport, so later reports reuse that window.
        ''' </summary>
        Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
            Try
                Dim stscript As String

                StrReportPath = StrReportPath.Replace("\", "\\")
                stscript = "<script language='javascript'>window.open('" + StrReportPath + _
              "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"

                RegisterStartupScript("OpenReport", stscript)
            Catch
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Each label's text comes from FnAsgnCaptn. It receives a literal default, the control
        ''' key, and a resource caption looked up by the page prefix, "_" and that key in the
        ''' current language.
        ''' </summary>
        Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)

            Try
                Dim strPgId As String
                strPgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

                LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "LedgerEnquiry", "PGCaption", objTdll.FNReadResource(strPgId + "_PGCaption", strlang, "CAPTION"))
                LTTDValDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "From Date", "ValDt", objTdll.FNReadResource(strPgId + "_ValDt", strlang, "CAPTION"))
                LTTDAvalDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "To Date", "AvalDt", objTdll.FNReadResource(strPgId + "_AvalDt", strlang, "CAPTION"))
                LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "ProductID", "PrdID", objTdll.FNReadResource(strPgId + "_PrdID", strlang, "CAPTION"))
                LTXTGLHeadID.Text = FnAsgnCaptn(xmlDoc, "GLHeadID", "GLHeadID", objTdll.FNReadResource(strPgId + "_GLHeadID", strlang, "CAPTION"))
                LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "AccountID", "AcctID", objTdll.FNReadResource(strPgId + "_AcctID", strlang, "CAPTION"))
                LCBOOption.Text = FnAsgnCaptn(xmlDoc, "Option", "Option", objTdll.FNReadResource(strPgId + "_Option", strlang, "CAPTION"))
                LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "BranchID", "BrID", objTdll.FNReadResource(strPgId + "_BrID", strlang, "CAPTION"))
                LTXTOprtngBrID.Text = FnAsgnCaptn(xmlDoc, "OprBranchID", "OprtngBrID", objTdll.FNReadResource(strPgId + "_OprtngBrID", strlang, "CAPTION"))


            Catch

                Throw
            End Try
        End Sub

#End Region


    End Class

End Namespace
