' Handles the toolbar actions of a transaction entry page (cancel, clear, add, edit, view and
' opening a linked page), and also sets up the child menu, report popups and captions. Add, edit
' and main-page open first call FnRetValues, and they stop with a message page when it returns
' anything other than "-1". Each action sets the ViewState flags ClrKeyFlds and ClrNonKeyFlds,
' which decide which control groups ProcClearAction later wipes. Browser behaviour is injected as
' keyed startup scripts such as "focus", "OMTask" and "OpenReport". A key registers only once per
' request, so the first registration of a key wins. Errors are rethrown unchanged to the caller.
#Region "Imports Directives"
Imports System
Imports System.Data
Imports System.Data.SqlClient
#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Resets the page to an empty state. It clears parent-frame controls (only when this is not a
    ''' child page), the status bar texts and their ev* column values, the child menu, and any
    ''' pending focus and task group. It then clears the page's own controls and dataset, and
    ''' finally hides the non-key fields.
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

            ' Setting both flags True makes the next ProcClearAction clear key and non-key
            ' controls alike.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the page code (the second part of HdnPageQryStrVal) followed by
            ' "PrntTlBarAXN", so each page code keeps its own entry.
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
    ''' Clears only the control groups whose ViewState flag is True, as left by the last cancel,
    ''' add, edit or view action; the dataset is cleared regardless of the flags.
    ''' </summary>
    Private Sub ProcClearAction()
        Try

            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' A focus script already registered in this request, for example by SetFocus,
                ' takes precedence, so default focus is requested only when none exists.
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

            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected record for editing. FnRetValues must return "-1"; the values then come
    ''' from the dataset and the toolbar state is prefixed with the current action. Both clear flags
    ''' are set False so that a later clear keeps the loaded fields.
    ''' </summary>
    Private Sub ProcEditAction()

        Try
            Dim Returnvalue As Object


            Returnvalue = FnRetValues()

            If Returnvalue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If


            FnRetriveFromDs()

            ' A modified record adds "D|Y:P|Y:" after the action. For example, action "E" with an
            ' existing value "X" gives "E#D|Y:P|Y:X"; otherwise the result is "E#X".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

            ' When HDNDisableAll is "Y", the record stays visible but its input and sub controls
            ' are disabled after the buttons were enabled.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Prepares a new entry. After FnRetValues succeeds, the non-key controls are emptied before
    ''' the dataset values are loaded. Only ClrNonKeyFlds is left True, so a later clear wipes
    ''' entered data but keeps the key fields.
    ''' </summary>
    Private Sub ProcAddAction()

        Try
            Dim Returnvalue As Object


            Returnvalue = FnRetValues()

            If Returnvalue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If

            FnClearCtls()

            FnRetriveFromDs()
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
    ''' Opens the linked page. Parts 1 to 4 of HdnPageQryStrVal are passed on the query string as
    ''' MID, SCR, MPT and ACR, with CHILD=YES added for child pages.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrModuleID As String
            Dim StrPageCode As String
            Dim StrMsgPageTitle As String
            Dim StrActCode As String
            Dim Returnvalue As Object

            StrModuleID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrPageCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMsgPageTitle = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrActCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            'keeping the update function 1st to get the AcctID
            Returnvalue = FnRetValues()

            If Returnvalue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is "N" when FnRetValues fails and "Y" once the columns and fields have
                ' been stored.
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If


            ' The entity columns and dataset fields are stored before the redirect is issued.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"

            ' Redirecting with False does not end the response, so the rest of this request still
            ' runs.
            If IsChildPage Then
                Response.Redirect(StrOpenPageName & "?ACR=" & StrActCode & "&MID=" & StrModuleID & "&SCR=" & StrPageCode & "&MPT=" + StrMsgPageTitle + "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrActCode & "&MID=" & StrModuleID & "&SCR=" & StrPageCode & "&MPT=" + StrMsgPageTitle + "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Shows the record read-only. ToolTxt is forced to "V" before the toolbar is rebuilt, so
    ''' HdnDynTlBrChange gets the prefix "V#". Input and sub controls are disabled while the buttons
    ''' stay enabled.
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

            ' Registering "focus" here stops ProcClearAction from adding its default first-control
            ' focus in the same request.
            SetFocus("txtGetIt")


        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the client toolbar with the screen type. The type is the ViewState value when
    ''' present; otherwise it is "Y" if the page has a child page and "N" if not. The value is also
    ''' kept in HdnScrType.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrLoadTb As String
            ' This variable is declared locally, so its value does not change the StrScrType used
            ' by ProcMainPgOpenAction.
            Dim StrScrType As String
            If ViewState("ScrType") <> Nothing Then
                StrScrType = CType(ViewState("ScrType"), String)
            Else
                If blnHasChildPage = True Then
                    StrScrType = "Y"
                Else
                    StrScrType = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrScrType)

            StrLoadTb = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrType) & "');objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrLoadTb)
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The injected script focuses the element only when it is not disabled, so a disabled control
    ''' never receives focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocus As String = "<SCRIPT language='javascript'>if (document.getElementById('" + ctrl + "').disabled == false){document.getElementById('" + ctrl + "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", strFocus)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Wraps raw script text in a script block. The two keys let a default task group (IsFromPB
    ''' True) and a regular one both be emitted in one response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Dim strOM As String
        Try
            strOM = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strOM)
            Else
                RegisterStartupScript("DefaultOMTask", strOM)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the control settings of every row in TBLOMTASK while keeping the rows themselves;
    ''' with no rows, iMax is -1 and the loop does nothing.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim dRow As DataRow
        Dim iMax As Integer
        Dim iRow As Integer
        Try
            iMax = dsFlds.Tables("TBLOMTASK").Rows.Count - 1

            For iRow = 0 To iMax
                dRow = dsFlds.Tables("TBLOMTASK").Rows(iRow)
                dRow("CTLID") = ""
                dRow("ENABLE") = ""
                dRow("VISIBLE") = ""
                dRow("READONLY") = ""
                dRow("ROWHIDE") = ""
                dRow("CLEARCTL") = ""
                dRow("FOCUSTOCTRL") = ""
                dRow = Nothing
            Next

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies captions from the view into the XML. Each row's Name, minus the page prefix, selects
    ''' a Table node by PageCtlName, and the row's Value replaces the first PageCtlCaption under
    ''' that node. Rows without a matching node are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim StrPgPrefix As String
        Try
            Dim xnlCollection As System.Xml.XmlNodeList
            Dim xmlNode As System.Xml.XmlNode
            Dim iMax As Integer
            Dim iRow As Integer
            Dim StrXPath As String

            StrPgPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            iMax = DView.Count - 1

            For iRow = 0 To iMax

                ' Mid is 1-based, so starting at prefix length + 2 drops the prefix and one
                ' separator character. For example, prefix "BRV" and Name "BRV_AcctID" yield
                ' "AcctID".
                StrXPath = "DETAIL/Table[PageCtlName='" & Mid(DView(iRow)("Name"), StrPgPrefix.Length + 2) & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(StrXPath)
                If IsNothing(xmlNode) = False Then
                    xnlCollection = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xnlCollection.Count > 0 Then
                        xnlCollection.Item(0).InnerText = DView(iRow)("Value")
                    End If
                End If
            Next

        Catch
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' Builds the child menu XML for the given action and shows it in Xml2, or hides Xml2 when the
    ''' returned data leaves nothing to show.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim dsMenu As New DataSet
            Dim iTotCntr As Integer
            Dim iTotCntr2 As Integer
            Dim StrPageCode As String
            Dim StrMenuXml As String
            Dim objMenuXml As New System.Xml.XmlDocument
            Dim DRel As DataRelation

            ' A MID query-string value overrides the first part of HdnPageQryStrVal.
            If Request.QueryString("MID") <> "" Then
                StrPageCode = Request.QueryString("MID")
            Else
                StrPageCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            'obtain data from DB
            dsMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrPageCode, Session("evJobRole"))

            'rename dataset
            dsMenu.DataSetName = "menubars"
            'rename tbl, set relation, a modified version of fnTranform
            If dsMenu.Tables.Count > 0 Then
                ' The first table becomes the root "menus" element of the generated XML.
                dsMenu.Tables(0).TableName = "menus"

                'Special Condition Checking

                If dsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    ' A first column named "Exit" marks that there is no menu, so Xml2 is hidden
                    ' and nothing further is built.
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsMenu.Tables.Count > 1 Then
                ' When there are no first-level items, the menu is hidden instead of rendering an
                ' empty root.
                If dsMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsMenu.Tables(1).TableName = "items"
                ' Passing True creates constraints, so values in the parent column must be unique
                ' or adding the relation fails. Nested makes child rows appear inside their parent
                ' row in the XML.
                DRel = New DataRelation("items", dsMenu.Tables(0).Columns(0), dsMenu.Tables(1).Columns(0), True)
                dsMenu.Relations.Add(DRel)
                DRel.Nested = True
            End If

            ' Each table after the first is renamed "items1", "items2" and so on. Table i is then
            ' linked from its second column to the first column of table i+1, which forms a chain
            ' of nested levels.
            For iTotCntr = 1 To dsMenu.Tables.Count - 1
                dsMenu.Tables(iTotCntr).TableName = "items" & iTotCntr

                If iTotCntr + 1 <= dsMenu.Tables.Count - 1 Then
                    DRel = New DataRelation("items" & iTotCntr, dsMenu.Tables(iTotCntr).Columns(1), dsMenu.Tables(iTotCntr + 1).Columns(0), True)
                    dsMenu.Relations.Add(DRel)
                    DRel.Nested = True
                End If

            Next

            'set the xml sting
            StrMenuXml = dsMenu.GetXml()

            If dsMenu.Tables.Count > 1 Then
                'rname all node for first level to items, first node of dataset remains the same
                For iTotCntr2 = 1 To dsMenu.Tables.Count - 1
                    ' Unifies the numbered element names so every level is written as <items>. For
                    ' example, with three tables, both <items1> and <items2> become <items>.
                    StrMenuXml = Replace(StrMenuXml, "<items" & iTotCntr2 & ">", "<items>")
                    StrMenuXml = Replace(StrMenuXml, "</items" & iTotCntr2 & ">", "</items>")

                Next
            End If

            ' With no tables at all, nothing is loaded and Xml2 keeps its current visibility.
            If dsMenu.Tables.Count > 0 Then
                objMenuXml.LoadXml(StrMenuXml)
                Xml2.Document = objMenuXml
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the report in a popup named "OpenReport", so repeated reports reuse the same window.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim StrOpenRptScrpt As String

            ' Backslashes are doubled because the path is placed inside a JavaScript string
            ' literal; for example, C:\r\a.pdf becomes C:\\r\\a.pdf.
            StrReportPath = StrReportPath.Replace("\", "\\")


            StrOpenRptScrpt = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrOpenRptScrpt)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label caption through FnAsgnCaptn. It passes the XML document, an English default,
    ''' the control key, and the resource text looked up as prefix + "_" + key for the current
    ''' language.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Dim StrText As String
        Dim StrPrd As String
        Try
            StrPrd = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' The page caption has an empty default, so an empty result falls back to the product
            ' name returned by ObjDAL.
            StrText = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(StrPrd & "_PGCaption", strlang, "CAPTION"))
            If StrText = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(StrPrd)
            Else
                LTXTPGCaption.Text = StrText
            End If

            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrPrd & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrPrd & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrPrd & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrPrd & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrPrd & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrPrd & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrPrd & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrPrd & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrPrd & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrPrd & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrPrd & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrPrd & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrPrd & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try

    End Sub
End Class
End Namespace
