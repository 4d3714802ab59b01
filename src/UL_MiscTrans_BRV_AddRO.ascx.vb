Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.HTMLControls
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Class UL_MiscTrans_BRV_AddRO
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Language key passed to objTdll.FNReadResource when ProcAsgnValToCaptn looks up the caption
    ''' of each label.
    ''' </summary>
    Dim strlang As String
    ''' <summary>
    ''' ProcClearOMTaskDS takes a ByRef parameter with the same name, which hides this field inside
    ''' that method.
    ''' </summary>
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Sent as the SCRTYP query-string value when ProcMainPgOpenAction redirects.
    ''' </summary>
    Dim StrScrType As String
    ''' <summary>
    ''' When True, the parent-frame clear routines are skipped, and the main-page redirect adds
    ''' CHILD=YES to its query string.
    ''' </summary>
    Dim IsChildPage As Boolean

    ''' <summary>
    ''' Page caption label, filled in ProcAsgnValToCaptn from the resolved caption or from the
    ''' product name.
    ''' </summary>
    Protected WithEvents LTXTPGCaption As System.Web.UI.WebControls.Label

#Region "Control Routines"
    ''' <summary>
    ''' Returns the screen to its empty state. It blanks the record-status spans and their stored
    ''' column values, hides the child menu and drops the saved toolbar action. It also sets both
    ''' clear flags True, so a later ProcClearAction clears key and non-key fields.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                'Cancel action clears all ctls in the parent screen
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' These mirror the four spans above, so the status values are cleared both on screen
            ' and in the stored columns.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The Session key is the second segment of HdnPageQryStrVal plus "PrntTlBarAXN", so
            ' only this screen's saved toolbar action is removed.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            ' Cancel passes False as the first argument, while the edit, add and view paths pass
            ' True.
            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The outcome depends on the flags set by the last action. Cancel sets both flags True, Add
    ''' sets only the non-key flag, and Edit and View set both False. So after Add only the non-key
    ''' fields are cleared, and after Edit or View only the dataset is.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            ' ViewState returns Nothing for a flag that was never set, and the late-bound
            ' comparison with True is then False, so nothing is cleared.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' If SetFocus or another call already registered a "focus" script in this request,
                ' the first-control focus calls are skipped.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared on every call, whatever the flags say.
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Loads a record for editing once FnRetValues returns "-1". Any other result shows a message
    ''' for the current ToolTxt action and stops before anything changes.
    ''' </summary>
    Private Sub ProcEditAction()
        Try

            Dim Ret As Object = FnRetValues()
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            ' When the record is marked as modified, an extra "D|Y:P|Y:" segment goes in after the
            ' action letter. For example, ToolTxt "E" with an empty hidden value gives
            ' "E#D|Y:P|Y:", otherwise just "E#".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' Both flags are False, so a later Clear keeps the loaded key and non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' With HDNDisableAll set to "Y", the record opens read-only while the buttons stay
            ' enabled from the line above.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Same gate as the edit path. Non-key controls are emptied before the dataset values are
    ''' loaded, and on a later Clear only non-key fields are wiped, so the key stays in place.
    ''' </summary>
    Private Sub ProcAddAction()

        Try
            Dim Ret As Object = FnRetValues()
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()

            ' Unlike edit, no modified-status segment is added here.
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Redirects to StrOpenPageName, carrying the four segments of HdnPageQryStrVal as ACR, MID,
    ''' SCR and MPT. On a failed FnRetValues it sets DoLdCMenu to "N" and returns without storing
    ''' anything.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim strMenuId, strScr, strMode, StrAccessRight As String
            strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAccessRight = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            Dim Ret As Object = FnRetValues()
            If Ret <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            ' Entity columns and dataset fields are stored before the redirect is issued.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"

            ' Example: segments "M1", "S1", "A" and "R" give "?ACR=R&MID=M1&SCR=S1&MPT=A&SCRTYP="
            ' followed by StrScrType, plus "&CHILD=YES" for a child page. Passing False to
            ' Redirect means the thread is not aborted, so no ThreadAbortException reaches the
            ' Catch.
            If IsChildPage Then
                Response.Redirect(StrOpenPageName & _
                            "?ACR=" & StrAccessRight & "&MID=" & strMenuId & _
                            "&SCR=" & strScr & _
                            "&MPT=" & strMode & _
                            "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & _
                            "?ACR=" & StrAccessRight & "&MID=" & strMenuId & _
                            "&SCR=" & strScr & _
                            "&MPT=" & strMode & _
                            "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Opens the record in view mode. It forces ToolTxt to "V", rebuilds the client toolbar, loads
    ''' the data, disables all input and sub controls but not the buttons, and moves focus to
    ''' txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try

            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            ' Because SetFocus registers under "focus", any ProcClearAction later in the same
            ' request skips its own focus calls.
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Picks the screen type: ViewState "ScrType" if present, else "Y" when blnHasChildPage is set,
    ''' else "N". The choice is stored in HdnScrType and passed to objTB.Build and
    ''' objTB.fnChangeTBBtn in a startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try

            Dim strIncludeScr As String
            Dim strscrTyp As String
            ' In this late-bound comparison an empty string also equals Nothing, so an empty
            ' ScrType falls through to the child-page test.
            If ViewState("ScrType") <> Nothing Then
                strscrTyp = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                strscrTyp = "Y"
            Else
                strscrTyp = "N"
            End If
            HdnScrType.Value = Trim(strscrTyp)

            strIncludeScr = "<SCRIPT language='javascript'>" & _
                            "objTB.Build('" & Trim(strscrTyp) & "');" & _
                            "objTB.fnChangeTBBtn('" & Trim(strscrTyp) & "');" & _
                            "</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", strIncludeScr)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The client script focuses the element only when it is not disabled. With
    ''' RegisterStartupScript, only the first script registered under a key in a request is emitted.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            Dim strFocusScript As String
            strFocusScript = "<SCRIPT language='javascript'>" & _
                             "if (document.getElementById('" & ctrl & "').disabled == false)" & _
                             "{document.getElementById('" & ctrl & "').focus()};" & _
                             "</SCRIPT>"
            RegisterStartupScript("focus", strFocusScript)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Wraps the supplied script text in a script block. Using a different key for IsFromPB lets
    ''' the default task script and a normal task script both be emitted in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try

            Dim strscript As String
            strscript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strscript)
            Else
                RegisterStartupScript("DefaultOMTask", strscript)
            End If


        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Blanks the seven control-state columns in every TBLOMTASK row but keeps the rows. With no
    ''' rows the loop does nothing, and a missing table raises an error that is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As System.Data.DataSet)
        Try

            Dim intCount As Integer
            For intCount = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intCount)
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
    ''' Overwrites config captions with values from the view. Each Name loses the page prefix plus
    ''' one more character; for example, prefix "AB" and Name "AB_BrID" give Mid(...,4) = "BrID". A
    ''' row whose control is not found, or that has no PageCtlCaption sibling, is skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Try

            Dim inti As Integer
            Dim StrXPath As String
            Dim xmlNodes As XmlNodeList
            Dim xmlnode As XmlNode
            Dim PgPrfx As String

            PgPrfx = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For inti = 0 To DView.Count - 1
                StrXPath = "DETAIL/Table[PageCtlName='" & Mid(DView(inti)("Name"), PgPrfx.Length + 2) & "']/PageCtlName"
                xmlnode = xmlDoc.SelectSingleNode(StrXPath)
                If Not IsNothing(xmlnode) Then
                    xmlNodes = xmlnode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodes.Count > 0 Then
                        xmlNodes.Item(0).InnerText = DView(inti)("Value")
                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Builds the child menu for Xml2 from a chain of tables. Table 0 becomes "menus" and is linked
    ''' to table 1 by their first columns. Each later table links its second column to the next
    ''' table's first column, and all links are nested so GetXml produces a tree.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try

            Dim dtsXML As DataSet = New DataSet
            Dim drlXML As DataRelation
            Dim intMnuTbl, intTbl As Integer
            Dim strMnuNm, strxml As String
            Dim docXML As XmlDocument = New XmlDocument

            ' The MID query-string value wins; otherwise the first segment of HdnPageQryStrVal is
            ' used.
            If Request.QueryString("MID") <> "" Then
                strMnuNm = Request.QueryString("MID")
            Else
                strMnuNm = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)   'example : SAST
            End If

            ' The first argument joins the user id, the second segment, the formatted date, two
            ' spaces and the time of day.
            dtsXML = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + _
                                    Format(Now.Date, Global_asax.DateFormat) + "  " + _
                                    Now.TimeOfDay.ToString(), _
                                    StrToolTxt, _
                                    Session("evUsrId"), _
                                    strMnuNm, _
                                    Session("evJobRole"))
            dtsXML.DataSetName = "menubars"

            If dtsXML.Tables.Count > 0 Then
                dtsXML.Tables(0).TableName = "menus"
                ' A first column named "Exit" acts as a signal to hide the menu instead of
                ' building it.
                If dtsXML.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dtsXML.Tables.Count > 1 Then
                ' A menu with no item rows is hidden rather than rendered empty.
                If dtsXML.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dtsXML.Tables(1).TableName = "items"

                drlXML = New DataRelation("items", _
                                            dtsXML.Tables(0).Columns(0), _
                                            dtsXML.Tables(1).Columns(0), _
                                            True)

                dtsXML.Relations.Add(drlXML)
                ' Nested relations make GetXml write child rows inside their parent elements
                ' instead of as flat siblings.
                drlXML.Nested = True
            End If

            For intTbl = 1 To dtsXML.Tables.Count - 1

                ' Table 1 is renamed from "items" to "items1" here. Its relation to "menus" was
                ' already created under the name "items", so that relation is unaffected.
                dtsXML.Tables(intTbl).TableName = "items" & intTbl

                ' The last table has no next table, so it gets no outgoing relation.
                If (intTbl + 1) <= dtsXML.Tables.Count - 1 Then

                    drlXML = New DataRelation("items" & intTbl, _
                                                dtsXML.Tables(intTbl).Columns(1), _
                                                dtsXML.Tables(intTbl + 1).Columns(0), _
                                                True)

                    dtsXML.Relations.Add(drlXML)
                    drlXML.Nested = True
                End If

            Next

            strxml = dtsXML.GetXml

            ' Every numbered element name is turned back into plain "items". For example, three
            ' tables give menus, items1 and items2, which become nested menus, items, items.
            If dtsXML.Tables.Count > 1 Then
                For intMnuTbl = 1 To dtsXML.Tables.Count - 1
                    strxml = Replace(strxml, "<items" & intMnuTbl & ">", "<items>")
                    strxml = Replace(strxml, "</items" & intMnuTbl & ">", "</items>")
                Next
            End If

            ' With no tables at all, Xml2 keeps its current document and visibility.
            If dtsXML.Tables.Count > 0 Then
                docXML.LoadXml(strxml)
                Xml2.Document = docXML
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Opens the report path in a popup window through a startup script.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try

            Dim strscript As String
            ' Backslashes are doubled so the JavaScript string literal yields the original path.
            ' For example, a\b is written as a\\b and read back as a\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            strscript = "<script language='javascript'>" & _
                        "window.open('" & StrReportPath & _
                        "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strscript)


        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "Assigning Lables from config xml to controls"
    ''' <summary>
    ''' Each label receives FnAsgnCaptn with the config document, a default text, a control key and
    ''' the resource looked up under the page prefix plus "_" plus that key, for example "AB_BrID".
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim PgPrfx As String
        Dim strCaption As String
        Try
            PgPrfx = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)  'converting default Captions
            ' The page caption has an empty default, so when nothing resolves, the label falls
            ' back to ObjDAL.FnGetPrdName for the page prefix.
            strCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(PgPrfx & "_PGCaption", strlang, "CAPTION"))
            If strCaption = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(PgPrfx)
            Else
                LTXTPGCaption.Text = strCaption
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(PgPrfx & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(PgPrfx & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(PgPrfx & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(PgPrfx & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(PgPrfx & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(PgPrfx & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(PgPrfx & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(PgPrfx & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(PgPrfx & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(PgPrfx & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(PgPrfx & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(PgPrfx & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(PgPrfx & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

#End Region



End Class
End Namespace
