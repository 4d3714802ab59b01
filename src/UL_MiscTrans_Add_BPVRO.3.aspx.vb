' Handles the toolbar actions of a transaction entry page (cancel, clear, edit, add, and opening a
' main or view page), and fills its menu and captions. The edit, add and main-page-open paths
' first call FnRetValues and continue only when it returns "-1"; any other result shows the
' message page for the current ToolTxt code and stops. Cancel, edit, add and view set the
' ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction later reads to decide which
' field groups to clear. Browser-side behaviour is sent as startup scripts under fixed keys
' ("focus", "OMTask", "OpenReport", "ChangeToPreTBAction"), and ASP.NET ignores a second
' registration under a key already used in the same request. ProcChildMenu turns a menu DataSet
' into nested XML for the Xml2 control, and ProcAsgnValToCaptn sets the label texts from resource
' lookups.
Imports System
Imports System.Xml
Imports System.Web.UI.Page

Imports WELNONOFRW.FRW
Imports OM_FAS
Imports DAL_FAS


Namespace WELNONO
Partial Class UL_MiscTrans_Add_BPVRO
    Inherits System.Web.UI.Page

#Region " Code Added by the Developer to References to Page Controls "

#End Region
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcCancelAction
    ' DESCRIPTION : Cancel the Current Record 
    '-------------------------------------------------------------------
    Private Sub ProcCancelAction()
        ' Resets the page to an empty state; parent-frame controls are cleared only when this page
        ' is not running as a child page.
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            ' Both the status spans and the matching ev* column values are emptied, so neither
            ' copy keeps the previous record's status.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)

            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' Both flags True means the next ProcClearAction clears key and non-key fields alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the second field of HdnPageQryStrVal followed by "PrntTlBarAXN",
            ' so only this screen's stored parent toolbar action is dropped.
            Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            ' Called with False as the first argument, where edit, add and view pass True.
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcClearAction
    ' DESCRIPTION : Clear the Current Record
    '-------------------------------------------------------------------
    Private Sub ProcClearAction()
        Try
            ' A flag that was never set is Nothing, which compares as not True, so that field
            ' group is left alone.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' Checking the "focus" key keeps any focus script already registered in this
                ' request, for example by SetFocus, from being replaced.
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
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcEditAction
    ' DESCRIPTION : Edit the Current Record 
    '-------------------------------------------------------------------
    Private Sub ProcEditAction()
        ' Loads a record for editing; any FnRetValues result other than "-1" (say "0") shows the
        ' message page and changes no fields.
        Try
            Dim strResultSet As Object
            strResultSet = FnRetValues()                  'obtain return value from middle tier

            If strResultSet <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            FnRetriveFromDs()
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                ' The toolbar code and "#" are put in front of the old value, with "D|Y:P|Y:"
                ' added when the record is flagged as modified. Example: ToolTxt "E", old value
                ' "X", status "Y" gives "E#D|Y:P|Y:X".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' Both flags False: a later ProcClearAction leaves the loaded fields as they are and
            ' clears only the dataset.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' When HDNDisableAll is "Y", fields and sub-controls are disabled after the buttons
            ' were enabled, so the buttons stay usable.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcAddAction
    ' DESCRIPTION : Add a new Record
    '-------------------------------------------------------------------
    Private Sub ProcAddAction()
        ' Same gate as edit; non-key controls are emptied before FnRetriveFromDs fills the form.
        Try
            Dim strResultSet As Object
            strResultSet = FnRetValues()
            If strResultSet <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If IsChildPage = False Then FnClearParentFrmCtls()
            FnClearCtls()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ' Key fields are kept but non-key fields are marked, so a later clear wipes the
            ' entered data and keeps the key.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcMainPgOpenAction
    ' DESCRIPTION : Page Process when a Child Page Opens to Main Page
    '-------------------------------------------------------------------
    Private Sub ProcMainPgOpenAction()
        ' Fields 1 to 4 of HdnPageQryStrVal become the MID, SCR, MPT and ACR query-string values
        ' of the page being opened.
        Try
            Dim strResultSet As Object
            Dim StrMnuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim StrMptID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            strResultSet = FnRetValues()                  'obtain return value from middle tier
            If strResultSet <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is "N" when FnRetValues fails and "Y" once storage and session have
                ' been filled.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            ' Entity and dataset values are stored before the redirect is issued.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            If IsChildPage Then
                ' Passing False to Response.Redirect does not end the response, so the rest of
                ' this request still runs; child pages get "&CHILD=YES" added.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrScr & "&MPT=" & StrMptID & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACR & "&MID=" & StrMnuId & "&SCR=" & StrScr & "&MPT=" & StrMptID & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcViewPgOpenAction
    ' DESCRIPTION : Page Process when a View Page Open
    '-------------------------------------------------------------------
    Private Sub ProcViewPgOpenAction()
        ' Forces the toolbar code to "V" before the toolbar is rebuilt, so HdnDynTlBrChange is
        ' prefixed with "V#". All fields end up disabled and only the buttons stay enabled.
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
            ' This registers the "focus" key, so the focus calls in ProcClearAction are skipped
            ' later in this request.
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : FnChangeToPreTBAction
    ' DESCRIPTION : Rebuild the Toolbar for the Screen Type
    '-------------------------------------------------------------------
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrTBScript, StrScType As String
            ' The screen type is ViewState("ScrType") when it is set; otherwise it is "Y" if the
            ' page has child pages and "N" if not.
            If ViewState("ScrType") <> Nothing Then
                StrScType = ViewState("ScrType")
            ElseIf blnHasChildPage = True Then
                StrScType = "Y"
            Else
                StrScType = "N"
            End If
            HdnScrType.Value = Trim(StrScType)
            ' The same trimmed type is written to HdnScrType and passed to both objTB.Build and
            ' objTB.fnChangeTBBtn.
            StrTBScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScType) & "');objTB.fnChangeTBBtn('" & Trim(StrScType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrTBScript)
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : SetFocus
    ' DESCRIPTION : Set the Focus to the Passed Control
    '-------------------------------------------------------------------
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strJavaScript As String
            ' The script focuses the element only when it is not disabled.
            strJavaScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strJavaScript)
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcRegStartOMTask
    ' DESCRIPTION : Write the startup Script for starting OM Task from Page Load
    '-------------------------------------------------------------------
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        ' strTaskGroup is inserted as raw script. The two keys let one page-load task and one
        ' IsFromPB task be registered in the same request, while a repeated call with the same
        ' flag is ignored.
        Try
            Dim strJavaScriptTmp As String
            strJavaScriptTmp = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strJavaScriptTmp)
            Else
                RegisterStartupScript("DefaultOMTask", strJavaScriptTmp)
            End If
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcClearOMTaskDS
    ' DESCRIPTION : Clear the OM Task entries of the passed DataSet
    '-------------------------------------------------------------------
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        ' Blanks the seven control-setting columns in every TBLOMTASK row and keeps the rows
        ' themselves; an empty table makes the loop run zero times.
        Try
            Dim ICnt As Integer
            Dim drDataRow As DataRow

            For ICnt = 0 To (dsFlds.Tables("TBLOMTASK").Rows.Count - 1)
                drDataRow = dsFlds.Tables("TBLOMTASK").Rows(ICnt)
                drDataRow.Item("CTLID") = ""
                drDataRow.Item("ENABLE") = ""
                drDataRow.Item("VISIBLE") = ""
                drDataRow.Item("READONLY") = ""
                drDataRow.Item("ROWHIDE") = ""
                drDataRow.Item("CLEARCTL") = ""
                drDataRow.Item("FOCUSTOCTRL") = ""
                drDataRow = Nothing
            Next ICnt
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcAsgnCaptn
    ' DESCRIPTION : Assign the Captions to the Child Page Controls from Main Page Captions
    '-------------------------------------------------------------------
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal DView As DataView)
        ' Each row's Name carries the prefix from field 1 plus one separator character, which Mid
        ' strips (1-based). Example: prefix "P01" and name "P01_BrID" start at position 5, giving
        ' "BrID".
        Dim HPfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim Cnt As Integer
            Dim tmpnode As Xml.XmlNode
            For Cnt = 0 To DView.Count - 1
                Dim StrCtlName As String = "DETAIL/Table[PageCtlName='" & Mid(DView(Cnt)("Name"), HPfx.Length + 2) & "']/PageCtlName"
                tmpnode = xmlDoc.SelectSingleNode(StrCtlName)
                ' Rows with no matching PageCtlName node are skipped; otherwise the first
                ' PageCtlCaption sibling gets the row's Value.
                If IsNothing(tmpnode) = False Then
                    Dim ctlCaption As Xml.XmlNodeList = tmpnode.ParentNode.SelectNodes("PageCtlCaption")
                    If ctlCaption.Count > 0 Then ctlCaption.Item(0).InnerText = DView(Cnt)("Value")
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcChildMenu
    ' DESCRIPTION : Write the Child Menu Tree to the Parent Frame
    '-------------------------------------------------------------------
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        ' Builds the child menu XML; the menu id is taken from the MID query string when it is
        ' non-empty, else from field 1 of HdnPageQryStrVal.
        Try
            Dim dsMain As New DataSet
            Dim drRltn As DataRelation
            Dim range, I As Integer
            Dim MnuID As String
            Dim strXml As String
            Dim Dxmldoc As New System.Xml.XmlDocument
            If Request.QueryString("MID") <> "" Then
                MnuID = Request.QueryString("MID")
            Else
                MnuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, the screen field, the formatted date, two
            ' spaces and the time of day.
            dsMain = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), MnuID, Session("evJobRole"))


            dsMain.DataSetName = "menubars"
            If dsMain.Tables.Count > 0 Then
                dsMain.Tables(0).TableName = "menus"
                ' A first column named "Exit" hides the menu and stops.
                If dsMain.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If dsMain.Tables.Count > 1 Then
                ' With a second table that has no rows, there is no menu to show.
                If dsMain.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    dsMain.Tables(1).TableName = "items"
                    ' createConstraints True adds a unique constraint on the parent column and a
                    ' foreign key on the child column, so duplicate parent values or orphan child
                    ' rows throw here and are rethrown. Nested makes GetXml write child rows
                    ' inside their parent rows.
                    drRltn = New DataRelation("items", dsMain.Tables(0).Columns(0), dsMain.Tables(1).Columns(0), True)
                    dsMain.Relations.Add(drRltn)
                    drRltn.Nested = True
                End If
            End If
            range = dsMain.Tables.Count - 1
            For I = 1 To range
                ' Every table from index 1 is renamed "items" plus its index (the earlier "items"
                ' name is replaced). Column 1 of each level is linked to column 0 of the next,
                ' forming a chain.
                dsMain.Tables(I).TableName = "items" & I
                If I + 1 <= dsMain.Tables.Count - 1 Then
                    drRltn = New DataRelation("items" & I, dsMain.Tables(I).Columns(1), dsMain.Tables(I + 1).Columns(0), True)
                    dsMain.Relations.Add(drRltn)
                    drRltn.Nested = True
                End If
            Next I
            strXml = dsMain.GetXml
            If dsMain.Tables.Count > 1 Then
                range = dsMain.Tables.Count - 1
                For I = 1 To range
                    ' The numbered tags are turned back into plain <items>. With three tables, the
                    ' result is menus > items > items at each nesting level.
                    strXml = Replace(strXml, "<items" & I & ">", "<items>")
                    strXml = Replace(strXml, "</items" & I & ">", "</items>")
                Next I

            End If
            ' With no tables at all, Xml2 keeps whatever visibility it already had.
            If dsMain.Tables.Count > 0 Then
                Dxmldoc.LoadXml(strXml)
                Xml2.Document = Dxmldoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcGenerateRpt
    ' DESCRIPTION : Generate Report to view Query Page 
    '-------------------------------------------------------------------
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so the path survives as a JavaScript string literal;
            ' "C:\r\a.pdf" becomes "C:\\r\\a.pdf".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim strJavaScript As String
            ' The window name "OpenReport" makes repeated reports load into the same browser
            ' window.
            strJavaScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strJavaScript)
        Catch
            Throw
        End Try
    End Sub
    '-------------------------------------------------------------------
    ' PROCEDURE : ProcAsgnValToCaptn
    ' DESCRIPTION : Assign Values to the page Captions
    '-------------------------------------------------------------------
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As Xml.XmlDocument)
        ' The page title falls back to the product name from ObjDAL when FnAsgnCaptn returns an
        ' empty string for the title.
        Try
            Dim MultiLingCaptn As String
            Dim strPrdID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            MultiLingCaptn = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strPrdID & "_PGCaption", strlang, "CAPTION"))
            If MultiLingCaptn = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strPrdID)
            Else
                LTXTPGCaption.Text = MultiLingCaptn
            End If
            ' Each label passes its default English text, its control key, and the resource text
            ' found under "<product id>_<key>" for the current language.
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strPrdID & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strPrdID & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strPrdID & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strPrdID & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strPrdID & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strPrdID & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strPrdID & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strPrdID & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strPrdID & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strPrdID & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strPrdID & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strPrdID & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(strPrdID & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
