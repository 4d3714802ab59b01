' Drives a single-record screen for a miscellaneous IBT business operation. Toolbar actions
' (cancel, clear, add, edit, main-page open, view) reset or load controls, show or hide key and
' non-key fields, and set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction
' later reads to decide what to wipe. Client-side behaviour comes from startup JavaScript
' registered under fixed keys ("focus", "OMTask", "DefaultOMTask", "ChangeToPreTBAction",
' "OpenReport"), so only the first block registered under a given key in a request is emitted.
' Child menus are built by chaining the tables of a returned DataSet into nested relations,
' serialising them to XML and binding the result to Xml2. Captions come from resource lookups and
' an XML caption document.
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Xml
Imports System.Web.UI
Imports OM_FAS
Imports System.Web

Namespace WELNONO
Partial Public Class UL_IBTMiscTran_View
    Inherits System.Web.UI.Page

    '#Region "Page Variables"

    '#End Region

    Private Sub ProcCancelAction()
        Try
            ' Both colon-joined calls belong to the single-line If, so parent key controls are
            ' also cleared only when the page is not hosted as a child.
            If IsChildPage = False Then FnClearParentFrmCtls() : FnClearParentFrmKeyCtls()
            'Clearing the audit trail fields
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' Setting both flags to True makes a later ProcClearAction wipe both the key fields
            ' and the non-key fields.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            'just to nullify previous action in session
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            ' IsFromPB is True, so the restored default task script is registered under
            ' "DefaultOMTask" rather than "OMTask".
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcClearAction()
        Try
            ' These flags are set by the cancel, add, edit and view actions, so what gets cleared
            ' depends on which of them ran last.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' The first key control gets focus only if no "focus" script has been registered
                ' in this request yet, so an earlier SetFocus call takes precedence.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then FnClearParentFrmCtls()
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()
            End If
            ' The dataset is cleared whatever the two flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcEditAction()
        Try
            Dim strRetVal As Object
            ' Any return value other than "-1" counts as a failed key check: the tool text is
            ' shown as a message and the method exits without changing any flags.
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then 'Valuating Primary key Value
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Return
            End If
            FnRetriveFromDs()
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ' Both flags are False, so a following clear keeps both the key fields and the loaded
            ' non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcAddAction()
        Try
            Dim strRetVal As Object
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then 'Valuating Primary key Value
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Return
            End If
            ' Existing control values are cleared before the retrieve, so the new record starts
            ' from empty fields.
            If IsChildPage = False Then FnClearParentFrmCtls()
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' The key is kept, but ClrNonKeyFlds True lets a later clear discard the non-key
            ' values the user entered.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrProgId As String
            Dim StrMenuPos As String
            Dim StrScrId As String
            Dim StrACR As String
            StrProgId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId)
            StrMenuPos = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.MenuPosition)
            StrACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ACR)
            Dim strRetVal As Object
            strRetVal = FnRetValues()
            If strRetVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ViewState("DoLdCMenu") = "N"
                Return
            End If
            ' Entity columns and dataset fields are stored before the redirect so the target page
            ' can read them.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Passing False to Redirect does not end the response, so processing of the
                ' current request continues. Only child pages add "&CHILD=YES".
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrProgId & "&SCR=" & StrScrId & "&MPT=" & StrMenuPos & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrProgId & "&SCR=" & StrScrId & "&MPT=" & StrMenuPos & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcViewPgOpenAction()
        Try
            ' Forcing the tool text to "V" before rebuilding the toolbar makes the appended
            ' dynamic toolbar value start with "V#".
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            ' Fields are shown but disabled, which gives a read-only view. Button controls stay
            ' enabled.
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)
            ' This registers under the "focus" key, so a later ProcClearAction in the same request
            ' will not move the focus.
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScript As String
            Dim StrScrTyp As String
            ' The screen type is chosen in this order: a ScrType stored in ViewState, else "Y"
            ' when blnHasChildPage is True, else "N".
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                StrScrTyp = "Y"
            Else
                StrScrTyp = "N"
            End If
            HdnScrType.Value = Trim(StrScrTyp)
            ' For a page with no stored type and a child page, the emitted script calls
            ' objTB.Build('Y') and then objTB.fnChangeTBBtn('Y').
            StrScript = "<SCRIPT language='javascript'>" & _
               "objTB.Build('" & Trim(StrScrTyp) & "');" & _
               "objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');" & "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try
    End Sub
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strfocusscript As String
            ' The generated script focuses the element only when its disabled property is false,
            ' so a disabled control is left alone.
            strfocusscript = "<SCRIPT language='javascript'>" & _
                "if (document.getElementById('" & ctrl & "').disabled == false){" & _
                   "document.getElementById('" & ctrl & "').focus()};" & _
                   "</SCRIPT>"
            RegisterStartupScript("focus", strfocusscript)
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StartOMTaskScript As String
            ' The task group string becomes the script body as it is, with no escaping.
            StartOMTaskScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            ' Separate keys let a default task script and a normal task script both be registered
            ' in one request.
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StartOMTaskScript)
            Else
                RegisterStartupScript("DefaultOMTask", StartOMTaskScript)
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intCnt As Integer
            Dim row As System.Data.DataRow
            ' Seven columns are blanked in every row of TBLOMTASK, but the rows themselves are
            ' kept. If the table is missing, the lookup yields Nothing and the resulting exception
            ' is rethrown.
            For intCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                row = dsFlds.Tables("TBLOMTASK").Rows(intCnt)
                row("CTLID") = ""
                row("ENABLE") = ""
                row("VISIBLE") = ""
                row("READONLY") = ""
                row("ROWHIDE") = ""
                row("CLEARCTL") = ""
                row("FOCUSTOCTRL") = ""
            Next intCnt
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
        Try
            Dim intCnt As Integer
            Dim XMLNodelist As XmlNodeList
            Dim XMLNode As XmlNode
            Dim XPATH As String
            For intCnt = 0 To DView.Count - 1
                ' Mid strips the module-id prefix plus one separator character. With prefix "AB",
                ' the name "AB_DrAmt" becomes "DrAmt", which is then used as the PageCtlName to
                ' match.
                XPATH = "DETAIL/Table[PageCtlName='" & Mid(DView(intCnt).Item("Name"), strPrefix.Length + 2) & "']/PageCtlName"
                XMLNode = xmlDoc.SelectSingleNode(XPATH)
                If Not IsNothing(XMLNode) Then
                    XMLNodelist = XMLNode.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first PageCtlCaption sibling takes the row's Value. Names with no
                    ' matching node are skipped without error.
                    If XMLNodelist.Count > 0 Then
                        XMLNodelist.Item(0).InnerText = DView(intCnt).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim DSMnuData As New DataSet
            Dim dr1 As DataRelation
            Dim MyNum As Integer
            Dim DtCount As Integer
            Dim Xmlstring As String
            Dim StrModuleId As String
            Dim XMLMenuDoc As New XmlDocument
            ' A non-empty MID in the query string takes priority over the module id held in the
            ' hidden field.
            If Request.QueryString("MID") <> "" Then
                StrModuleId = Request.QueryString("MID")
            Else
                StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
            End If
            ' The first argument joins the user id, screen id, formatted date, two spaces and time
            ' of day.
            DSMnuData = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ScreenId) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrModuleId, Session("evJobRole"))
            DSMnuData.DataSetName = "menubars"
            If DSMnuData.Tables.Count > 0 Then
                DSMnuData.Tables(0).TableName = "menus"
                ' A first column named "Exit" hides the menu and stops the build before any
                ' relations are made.
                If DSMnuData.Tables(0).Columns(0).ColumnName = "Exit" Then Xml2.Visible = False : Return
            End If
            If DSMnuData.Tables.Count > 1 Then
                If DSMnuData.Tables(1).Rows.Count = 0 Then Xml2.Visible = False : Return
                DSMnuData.Tables(1).TableName = "items"
                ' Column 0 of "menus" is linked to column 0 of the second table. Nested relations
                ' make GetXml write child rows inside their parent elements.
                dr1 = New DataRelation("items", DSMnuData.Tables(0).Columns(0), DSMnuData.Tables(1).Columns(0), True)
                DSMnuData.Relations.Add(dr1)
                dr1.Nested = True
            End If
            DtCount = DSMnuData.Tables.Count - 1
            For MyNum = 1 To DtCount
                ' This loop renames table 1 from "items" to "items1". With three tables it links
                ' items1 column 1 to items2 column 0, and the last table gets no outgoing
                ' relation.
                DSMnuData.Tables(MyNum).TableName = "items" & MyNum
                If MyNum + 1 <= DSMnuData.Tables.Count - 1 Then
                    dr1 = New DataRelation("items" & MyNum, DSMnuData.Tables(MyNum).Columns(1), DSMnuData.Tables(MyNum + 1).Columns(0), True)
                    DSMnuData.Relations.Add(dr1)
                    dr1.Nested = True
                End If
            Next MyNum
            Xmlstring = DSMnuData.GetXml

            If DSMnuData.Tables.Count > 1 Then
                DtCount = DSMnuData.Tables.Count - 1
                'Replacing itemsN tag to items tag
                For MyNum = 1 To DtCount
                    ' Collapsing every "itemsN" tag to "items" gives all menu levels the same
                    ' element name, so "<items2>" becomes "<items>".
                    Xmlstring = Replace(Xmlstring, "<items" & MyNum & ">", "<items" & ">")
                    Xmlstring = Replace(Xmlstring, "</items" & MyNum & ">", "</items" & ">")
                Next
            End If
            If DSMnuData.Tables.Count > 0 Then
                ' The XML is loaded only when at least one table came back. Otherwise Xml2 keeps
                ' its previous document and visibility.
                XMLMenuDoc.LoadXml(Xmlstring)
                Xml2.Document = XMLMenuDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Doubling each backslash keeps the path intact inside the JavaScript string literal,
            ' so "C:\r\a.pdf" is written as "C:\\r\\a.pdf".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim scriptstring As String
            ' The window name "OpenReport" makes repeated reports reuse the same browser window.
            scriptstring = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & "</script>"
            RegisterStartupScript("OpenReport", scriptstring)
        Catch
            Throw
        End Try
    End Sub
    '#Region "Procedure Code For Setting Captions"
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrMnuPos As String
            ' StrMnuPos actually holds the ModuleId entity, so resource keys take the form
            ' "<moduleId>_<key>", for example "<moduleId>_DrAmt".
            StrMnuPos = FnRetPageHdnVal(HdnPageQryStrVal.Value, Enumerations.PgQStrEntity.ModuleId)
            ' Each call passes the English default caption, the control key and the resource text
            ' for the current strlang, and assigns the result to the matching label.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "IBT Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(StrMnuPos & "_PGCaption", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrMnuPos & "_Narration", strlang, "CAPTION"))
            LVLBDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrMnuPos & "_DrAmt", strlang, "CAPTION"))
            LVLBCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrMnuPos & "_CrAmt", strlang, "CAPTION"))
            LTXTIBTNo.Text = FnAsgnCaptn(xmlDoc, "IBT Number", "IBTNo", objTdll.FNReadResource(StrMnuPos & "_IBTNo", strlang, "CAPTION"))
            LVLBTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrMnuPos & "_TxnType", strlang, "CAPTION"))
            LVLBTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrMnuPos & "_TxnCyID", strlang, "CAPTION"))
            LVLBValueDt.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrMnuPos & "_ValueDt", strlang, "CAPTION"))
            LVLBPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrMnuPos & "_PrdID", strlang, "CAPTION"))
            LVLBAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrMnuPos & "_AcctID", strlang, "CAPTION"))
            LVLBGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrMnuPos & "_GlHeadID", strlang, "CAPTION"))
            LTXTBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrMnuPos & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrMnuPos & "_FASTxnID", strlang, "CAPTION"))
            LVLBBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrMnuPos & "_BrID", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
    '#End Region
End Class
End Namespace
