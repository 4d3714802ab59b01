' Runs the toolbar actions of a web form for a ledger transaction (cancel, clear, edit, add,
' main-page open and view-page open) and the helpers those actions use to emit client startup
' scripts, build the child-menu XML and fill field captions. The actions share state through
' ViewState: Cancel, Edit, Add and View set the ClrKeyFlds and ClrNonKeyFlds flags, and
' ProcClearAction later reads them to decide which field groups to wipe. Edit, Add and main-page
' open first call FnRetValues and stop on any result other than "-1". Edit, Add and View also
' prepend the current toolbar action to HdnDynTlBrChange, so that hidden field collects one entry
' per action.
Imports System
Imports System.Data
Imports System.DBNull
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Xml
Imports WELNONOFRW.FRW
Imports WELNONO
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports System.Web

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_AddSO
    Inherits System.Web.UI.Page

#Region " Global Variable Declaration "

#End Region

#Region " Controls "
#End Region

#Region "Cancel Action"
    ''' <summary>
    ''' Resets the form to its empty state and sets both clear flags, so the next ProcClearAction
    ''' wipes key and non-key fields.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            ' Parent-frame controls are cleared only when this page is not open as a child page.
            If IsChildPage = False Then
                Call FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            ' The stored column values are reset alongside the status labels above, so a later
            ' read of these columns does not bring back the old status.
            Call FnChangeColValues("evRecStatus", "", False)
            Call FnChangeColValues("evRecModifiedStatus", "", False)
            Call FnChangeColValues("evModifiedBy", "", False)
            Call FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id (field 2 of HdnPageQryStrVal) followed by
            ' "PrntTlBarAXN"; with screen id "S1" the entry "S1PrntTlBarAXN" is removed.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            Call FnChangeColValues("evTaskName", "", False)

            Call FnClearCtls()

            Call FnClearDataset()
            FnClearKeyCtls()
            Call FnShowNonKeyFlds(False)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Clear Action"
    ''' <summary>
    ''' Clears only the field groups whose ViewState flag was left True by the last action; the
    ''' dataset is cleared in every case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                Call FnClearKeyCtls()
                If IsChildPage = False Then
                    Call FnClearParentFrmKeyCtls()
                End If
                ' Focus moves only when no script is registered yet under the "focus" key, which
                ' SetFocus also uses, so a focus request made earlier in the request is kept.
                If IsStartupScriptRegistered("focus") = False Then Call FnFocusToFirstKCtl()
            End If


            If ViewState("ClrNonKeyFlds") = True Then
                Call FnClearCtls()
                If IsChildPage = False Then
                    Call FnClearParentFrmCtls()
                End If
                ' Checked again after the key-field block, so any "focus" script registered there
                ' stops the non-key focus script from being added.
                If IsStartupScriptRegistered("focus") = False Then Call FnFocusToFirstCtl()
            End If

            Call FnClearDataset()
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Edit Action"
    ''' <summary>
    ''' Loads the stored record for editing after FnRetValues confirms the action, and leaves both
    ''' clear flags False so a later clear keeps what is shown.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim StrRetVal As Object
            StrRetVal = FnRetValues()
            ' StrRetVal is an Object, so this is a late-bound comparison with the string "-1"; any
            ' other value shows the message page for the current toolbar action and ends the edit.
            If StrRetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim)
                Exit Sub
            End If

            Call FnRetriveFromDs()

            ' With ToolTxt "E" and HdnDynTlBrChange "X", a record whose modified status is "Y"
            ' gives "E#D|Y:P|Y:X"; otherwise it gives "E#X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|" & "Y" & ":" & "P|" & "Y" & ":" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            Call FnShowNonKeyFlds(True)
            Call FnEnableBtnCtls(True)
            ' Button controls were enabled just above, so under HDNDisableAll "Y" the buttons stay
            ' usable while the input and sub controls are disabled.
            If HDNDisableAll.Value = "Y" Then
                Call FnEnableCtls(False)
                Call FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Add Action"
    ''' <summary>
    ''' Prepares the form for a new entry. Controls are cleared before FnRetriveFromDs runs, and
    ''' only the non-key clear flag is set, so a later clear wipes the entered details but keeps the
    ''' key fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim StrRetVal As Object
            StrRetVal = FnRetValues()
            If StrRetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim)
                Exit Sub
            End If

            If IsChildPage = False Then
                Call FnClearParentFrmCtls()
            End If

            Call FnClearCtls()
            Call FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            Call FnShowNonKeyFlds(True)
            Call FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Main Page Open Action"
    ''' <summary>
    ''' Checks the action, stores the page data and then redirects to StrOpenPageName, with fields 1
    ''' to 4 of HdnPageQryStrVal as MID, SCR, MPT and ACR.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()

        Try
            Dim strModId As String
            Dim StrMenuCode As String
            Dim StrScrId As String
            Dim StrMnuPath As String

            strModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPath = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrMenuCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            Dim StrRetVal As Object
            StrRetVal = FnRetValues()
            If StrRetVal <> "-1" Then
                Call FnShowMsgPage(ToolTxt.Value.Trim)
                ' DoLdCMenu is "N" when the check fails and "Y" once the data has been stored.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            '==================Main Page Open Action================
            Call AsgnEntColintoStorage()

            '*-- Assign DataSet to object m_dsData --*'
            Call AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"

            '==================Main Page Open Action ENDs================

            If IsChildPage Then
                ' With page "P.aspx", menu code "C1", module "M1", screen "S1", path "A" and
                ' screen type "T", this gives
                ' "P.aspx?ACR=C1&MID=M1&SCR=S1&MPT=A&SCRTYP=T&CHILD=YES"; the False argument lets
                ' the request finish instead of ending it at the redirect.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrMenuCode & "&MID=" & strModId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrMenuCode & "&MID=" & strModId & "&SCR=" & StrScrId & "&MPT=" & StrMnuPath & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "View Page Open Action"
    ''' <summary>
    ''' Opens the record read-only. It forces the toolbar action to "V", rebuilds the client
    ''' toolbar, loads the data, disables the inputs while keeping the buttons enabled, and focuses
    ''' txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            Call FnChangeToPreTBAction()
            Call FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            Call FnShowNonKeyFlds(True, False)
            Call FnEnableCtls(False)
            Call FnEnableSubCtls(False)
            Call FnEnableBtnCtls(True)
            Call SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Change the TB Action to Previous"

    ''' <summary>
    ''' Chooses the screen type from ViewState, or else "Y" or "N" depending on blnHasChildPage. It
    ''' stores the result in HdnScrType and passes the same value to the client toolbar's Build and
    ''' fnChangeTBBtn calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim script As String
            Dim strScrTyp As String

            If ViewState("ScrType") <> Nothing Then
                strScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    strScrTyp = "Y"
                Else
                    strScrTyp = "N"
                End If
            End If
            HdnScrType.Value = Trim(strScrTyp)

            script = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(strScrTyp) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", script)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Set Focus"

    ''' <summary>
    ''' Registers under the "focus" key that ProcClearAction checks. In the browser, focus moves
    ''' only when the element is not disabled, and a missing element id makes the script fail at
    ''' getElementById.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocus As String
            strFocus = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strFocus)
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "OM Task Group"

    '//-----OM Task Group Script -----
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        ' Wraps raw script text in a script tag. The two keys let one default task script and one
        ' other task script both be registered in the same response.
        Try
            Dim strStartScript As String
            strStartScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strStartScript)
            Else
                RegisterStartupScript("DefaultOMTask", strStartScript)
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to Clear the OM Dataset"

    ''' <summary>
    ''' Blanks seven columns in every TBLOMTASK row but keeps the rows themselves; if the table is
    ''' absent, Tables("TBLOMTASK") yields Nothing and the loop's exception is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim intRowCnt As Integer

            For intRowCnt = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(intRowCnt)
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
#End Region

#Region "Procedure to assign the Caption"

    ''' <summary>
    ''' Copies caption values from DView into the PageCtlCaption node of the matching DETAIL/Table
    ''' entry in xmlDoc; rows with no matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim strCtlName As String
        Try
            Dim i As Integer
            Dim strColName As String
            Dim strXmlPath As String
            Dim xmlNodeLst As XmlNodeList
            Dim xmlNode As XmlNode

            strCtlName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For i = 0 To DView.Count - 1
                ' Strips the prefix (field 1 of HdnPageQryStrVal) plus one separator character;
                ' with prefix "AB", Mid starts at position 4, so "AB_BrID" becomes "BrID".
                strColName = Mid(DView(i)("Name"), strCtlName.Length + 2)
                strXmlPath = "DETAIL/Table[PageCtlName='" & strColName & "']/PageCtlName"

                xmlNode = xmlDoc.SelectSingleNode(strXmlPath)
                If Not IsNothing(xmlNode) Then
                    xmlNodeLst = xmlNode.ParentNode.SelectNodes("PageCtlCaption")

                    If xmlNodeLst.Count > 0 Then
                        xmlNodeLst.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Procedure to assign the Child Menu Data"

    ''' <summary>
    ''' Builds a nested menu XML from the menu dataset and binds it to Xml2, or hides Xml2 when
    ''' there is nothing to show.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim ds As New DataSet()
            Dim dr As DataRelation
            Dim intCnt As Integer
            Dim intIdx As Integer
            Dim strModId, StrMenuDetl As String
            Dim xmlChldMenu As New XmlDocument()

            If Request.QueryString("MID") <> "" Then
                strModId = Request.QueryString("MID")
            Else
                strModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, screen id, formatted date, two spaces and the
            ' time of day.
            ds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strModId, Session("evJobRole"))
            ds.DataSetName = "menubars"

            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                ' A first column named "Exit", or an empty second table, hides the menu and stops
                ' before any XML is built.
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If ds.Tables.Count > 1 Then
                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                Else
                    ds.Tables(1).TableName = "items"
                    ' The True argument creates constraints, so Relations.Add throws when the
                    ' parent key column has duplicates or a child value has no parent.
                    dr = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                    ds.Relations.Add(dr)
                    dr.Nested = True
                End If
            End If


            'To Set Table name
            For intCnt = 1 To ds.Tables.Count - 1
                ' Renaming replaces the "items" name given above; with three tables the names are
                ' menus, items1 and items2, and the relations link menus.col0 to items1.col0 and
                ' items1.col1 to items2.col0.
                ds.Tables(intCnt).TableName = "items" & intCnt

                'added the relatioship
                If intCnt + 1 <= ds.Tables.Count - 1 Then
                    dr = New DataRelation("items" & intCnt, ds.Tables(intCnt).Columns(1), ds.Tables(intCnt + 1).Columns(0), True)
                    ds.Relations.Add(dr)
                    dr.Nested = True
                End If
            Next intCnt

            StrMenuDetl = ds.GetXml()

            If ds.Tables.Count > 1 Then
                For intCnt = 1 To ds.Tables.Count - 1
                    ' Numbered element names are renamed back to "items", so every nesting level
                    ' appears under the same tag; the closing bracket in the search text keeps
                    ' "<items1>" from matching "<items10>".
                    StrMenuDetl = Replace(StrMenuDetl, "<items" & intCnt & ">", "<items>")
                    StrMenuDetl = Replace(StrMenuDetl, "</items" & intCnt & ">", "</items>")
                Next
            End If


            ' With no tables, no XML is loaded and Xml2 keeps its previous visibility.
            If ds.Tables.Count > 0 Then
                xmlChldMenu.LoadXml(StrMenuDetl)
                Xml2.Document = xmlChldMenu
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region " Generate Report "

    ''' <summary>
    ''' Opens the report path in a popup window named OpenReport when the page loads in the browser.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim strScript As String

            ' Backslashes are doubled so they survive inside the JavaScript string literal;
            ' "C:\r\a.pdf" becomes "C:\\r\\a.pdf".
            StrReportPath = StrReportPath.Replace("\", "\\")
            strScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Assign value to the Caption"

    ''' <summary>
    ''' Sets each field label through FnAsgnCaptn from a default text, the control key and the
    ''' resource entry keyed by the id in field 1 plus "_" and the key.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim strRes As String
        Dim strPrdId As String
        Try
            strPrdId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            strRes = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strPrdId & "_PGCaption", strlang, "CAPTION"))
            ' The page caption has no default text, so an empty result falls back to the name
            ' returned by ObjDAL.FnGetPrdName.
            If strRes = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strPrdId)
            Else
                LTXTPGCaption.Text = strRes
            End If

            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strPrdId & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strPrdId & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strPrdId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strPrdId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strPrdId & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strPrdId & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strPrdId & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strPrdId & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strPrdId & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strPrdId & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strPrdId & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strPrdId & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(strPrdId & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

#End Region
End Class
End Namespace
