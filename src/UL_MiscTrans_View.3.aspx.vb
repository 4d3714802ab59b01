Imports System.Data
Imports System.Math
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports WELNONOFRW.FRW
Imports OM_FAS

Namespace WELNONO
Partial Public Class UL_MiscTrans_View
    Inherits System.Web.UI.Page

#Region "Global Declaration"
#End Region

#Region "Page Controls"
#End Region

#Region "Page Common Action Procedure"

    ''' <summary>
    ''' Resets the page to its starting state. It blanks the status-bar labels and their stored
    ''' column values, hides the child menu, and sets both clear flags. It also drops the focus
    ''' target and this screen's stored parent toolbar action, then restores the default OM task
    ''' group before clearing controls and the dataset.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-frame controls are cleared only when the page is not running as a child page.
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' The evRecStatus to evModifiedDate column values are blanked along with the visible
            ' labels, so labels and stored values stay in step.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' These flags are read by ProcClearAction, so a later clear empties both key and
            ' non-key fields.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the second segment of HdnPageQryStrVal followed by
            ' "PrntTlBarAXN", giving each screen its own entry.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ' When the restored group is not Nothing, it is emitted as a startup script under the
            ' "DefaultOMTask" key, because IsFromPB is passed as True.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            End If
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
    ''' Clears only what the two ViewState flags allow. ProcCancelAction sets both True, so key and
    ''' non-key fields are emptied. ProcEditAction and ProcViewPgOpenAction set both False, so only
    ''' FnClearDataset runs. ProcAddAction sets key False and non-key True, so the entered key
    ''' values survive while the other fields are emptied.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' The first key control is focused only if no "focus" startup script has been
                ' registered yet in this request, so a focus set earlier through SetFocus is kept.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                ' The same guard applies here. When both flags are set, this call runs only if no
                ' "focus" script exists by this point.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' FnClearDataset runs whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' FnRetValues must return "-1" for success. Any other result shows a message page for the
    ''' current toolbar action and leaves the page unchanged.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim IntRes As Object = FnRetValues()
            If IntRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' A modified record gets an extra "D|Y:" marker. For example, with ToolTxt "E" and an
            ' existing value "X", the hidden field becomes "E#D|Y:X"; otherwise it becomes "E#X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ' Both flags are False, so a later ProcClearAction keeps the loaded record's key and
            ' non-key values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same success check as ProcEditAction. Non-key controls, and the parent frame's
    ''' controls when this is not a child page, are emptied before FnRetriveFromDs loads data.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim IntRes As Object = FnRetValues()
            If IntRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' Key values are kept on a later clear, but non-key values are emptied.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads segments 1 to 4 of HdnPageQryStrVal as MID, SCR, MPT and ACR. On success it stores
    ''' entity columns and dataset fields, then redirects to StrOpenPageName carrying those values
    ''' plus SCRTYP.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strAccRights As String
            Dim strMID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMPT As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            strAccRights = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim objVal As Object = FnRetValues()
            ' DoLdCMenu is set to "N" on failure and "Y" on success.
            If objVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"

            If IsChildPage = True Then
                ' Passing False to Redirect lets the request finish instead of aborting the
                ' thread, so no ThreadAbortException reaches this Try block. CHILD=YES is added
                ' only for child pages.
                Response.Redirect(StrOpenPageName & "?ACR=" & strAccRights & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strAccRights & "&MID=" & strMID & "&SCR=" & strScr & "&MPT=" & strMPT & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces the toolbar action to "V" and registers the toolbar script. It then loads the record,
    ''' disables editing controls while leaving the button controls enabled, and focuses txtGetIt.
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
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The screen type is chosen in this order: ViewState("ScrType") if set, else "Y" when
    ''' blnHasChildPage is True, else "N". The trimmed value goes to HdnScrType and to the
    ''' client-side objTB.Build and fnChangeTBBtn calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strScript As String
            Dim ScrType As String
            If ViewState("ScrType") <> Nothing Then
                ScrType = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                ScrType = "Y"
            Else
                ScrType = "N"
            End If
            HdnScrType.Value = Trim(ScrType)
            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrType) & "');objTB.fnChangeTBBtn('" & Trim(ScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Registers under the "focus" key, the same key ProcClearAction tests. A second script with an
    ''' existing key is ignored, so the first focus registration in a request wins. The script
    ''' focuses the element only when it is not disabled.
    ''' </summary>
    Private Sub SetFocus(ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "OM Task Related Procedures "

    ''' <summary>
    ''' strTaskGroup is raw script text wrapped in a script tag. Different keys are used for normal
    ''' and default tasks, so both can appear in one response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strStartup As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strStartup)
            Else
                RegisterStartupScript("DefaultOMTask", strStartup)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Blanks seven columns in every row of TBLOMTASK but keeps the rows themselves. An empty table
    ''' does nothing, and a missing table raises an error that is re-thrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            For IntCnt As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(IntCnt)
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

#Region "Label Caption Procedure"

    ''' <summary>
    ''' For each DView row, Mid starting at strPrefix.Length + 2 skips the prefix plus one separator
    ''' character; for example, prefix "ABC" and Name "ABC_DrAmt" give "DrAmt". The first
    ''' PageCtlCaption beside the matching PageCtlName is overwritten with the row's Value. Rows
    ''' with no match are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            For cntDNdDc As Integer = 0 To DView.Count - 1
                Dim StrXpth As String = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(cntDNdDc).Item("Name"), strPrefix.Length + 2) & "']/PageCtlName"
                Dim xmlNode As XmlNode = xmlDoc.SelectSingleNode(StrXpth)
                If Not IsNothing(xmlNode) Then
                    Dim xmlNodeList As XmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = DView(cntDNdDc).Item("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' MID is taken from the query string when it is non-empty, otherwise from the first hidden
    ''' segment. The returned tables are turned into nested XML that is shown through Xml2.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim strMId As String
            If Request.QueryString("MID") <> "" Then
                strMId = Request.QueryString("MID")
            Else
                strMId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            Dim ObjList As New DataSet
            ObjList = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMId, Session("evJobRole"))
            ObjList.DataSetName = "menubars"
            If ObjList.Tables.Count > 0 Then
                ObjList.Tables(0).TableName = "menus"
                ' A first table whose first column is named "Exit" means there is no menu, so Xml2
                ' is hidden.
                If ObjList.Tables(0).Columns(0).ColumnName = "Exit" Then

                    Xml2.Visible = False
                    Exit Sub
                End If

            End If

            ' A second table with no rows also hides the menu. Otherwise it is nested under the
            ' first table on their first columns, and the loop below renames it to "items1".
            If ObjList.Tables.Count > 1 Then
                If ObjList.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    ObjList.Tables(1).TableName = "items"
                    Dim dr As New DataRelation("items", ObjList.Tables(0).Columns(0), ObjList.Tables(1).Columns(0), True)
                    ObjList.Relations.Add(dr)
                    dr.Nested = True
                End If
            End If
            Dim IntColCnt As Integer
            ' Level n links its second column to the first column of level n+1, building a tree in
            ' which the last level has no children. With createConstraints True, the parent column
            ' must hold unique values or adding the relation throws.
            For IntColCnt = 1 To ObjList.Tables.Count - 1
                ObjList.Tables(IntColCnt).TableName = "items" & IntColCnt
                If IntColCnt + 1 <= ObjList.Tables.Count - 1 Then
                    Dim dr As New DataRelation("items" & IntColCnt, ObjList.Tables(IntColCnt).Columns(1), ObjList.Tables(IntColCnt + 1).Columns(0), True)
                    ObjList.Relations.Add(dr)
                    dr.Nested = True
                End If
            Next
            Dim strXml As String
            strXml = ObjList.GetXml
            If ObjList.Tables.Count > 1 Then
                For IntColCnt = 1 To ObjList.Tables.Count - 1
                    ' Start 1 and count -1 replace every occurrence, so "<items2>" becomes
                    ' "<items>". Every level then uses the same element name at each depth.
                    strXml = Replace(strXml, "<items" & IntColCnt & ">", "<items>", 1, -1)
                    strXml = Replace(strXml, "</items" & IntColCnt & ">", "</items>", 1, -1)
                Next
            End If
            ' With no tables, Xml2 keeps its previous document and visibility.
            If ObjList.Tables.Count > 0 Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(strXml)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are doubled so the path survives inside a JavaScript string literal; for
    ''' example, "C:\r.pdf" becomes "C:\\r.pdf". The report opens in a 450x400 window named
    ''' OpenReport.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strOpenRowWise As String = "<script language='javascript'>" & "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & "</script>"
            RegisterStartupScript("OpenReport", strOpenRowWise)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Language Read and Assign Procedure"

    ''' <summary>
    ''' Each label gets FnAsgnCaptn's result from the XML document, an English default text, the
    ''' control key, and the resource read for "&lt;screen code&gt;_&lt;key&gt;" in strlang. The
    ''' screen code is segment 1 of HdnPageQryStrVal.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim strScrCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(strScrCode & "_" & "PGCaption", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strScrCode & "_" & "Narration", strlang, "CAPTION"))
            LVLBDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn.Amount", "DrAmt", objTdll.FNReadResource(strScrCode & "_" & "DrAmt", strlang, "CAPTION"))
            LVLBCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn.Amount", "CrAmt", objTdll.FNReadResource(strScrCode & "_" & "CrAmt", strlang, "CAPTION"))
            LVLBTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strScrCode & "_" & "TxnType", strlang, "CAPTION"))
            LVLBTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strScrCode & "_" & "TxnCyID", strlang, "CAPTION"))
            LVLBValueDt.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strScrCode & "_" & "ValueDt", strlang, "CAPTION"))
            LVLBPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strScrCode & "_" & "PrdID", strlang, "CAPTION"))
            LVLBAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strScrCode & "_" & "AcctID", strlang, "CAPTION"))
            LVLBGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strScrCode & "_" & "GlHeadID", strlang, "CAPTION"))
            LTTDBusnDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strScrCode & "_" & "BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strScrCode & "_" & "FASTxnID", strlang, "CAPTION"))
            LVLBBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strScrCode & "_" & "BrID", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
