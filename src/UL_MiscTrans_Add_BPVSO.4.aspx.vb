' Code-behind for an entry page that reacts to toolbar actions (cancel, clear, edit, add, view,
' open), builds a nested XML child menu, registers client startup scripts and fills control
' captions. The actions share state through ViewState flags, chiefly ClrKeyFlds and ClrNonKeyFlds,
' which cancel, edit and add set and ProcClearAction later reads to decide what to wipe.
' HdnPageQryStrVal is a packed hidden value whose segments 1 to 4 are read with FnRetPageHdnVal,
' and HdnDynTlBrChange accumulates toolbar state by prefixing the current ToolTxt action and a "#"
' separator. Focus, toolbar, task and report behaviour reaches the browser only through scripts
' registered under fixed keys.
Imports System.Xml
Imports System.Data
Imports System.Xml.XPath
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Used here only in ProcAsgnValToCaptn, to supply the page caption when no caption text is
    ''' found.
    ''' </summary>
    Dim ObjDAL As DAL_SAMCommon


#Region " Page Action Procedures "

    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then FnClearParentFrmCtls()
            If IsChildPage = False Then FnClearParentFrmKeyCtls()

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ' Setting both flags True makes a following ProcClearAction wipe both key and non-key
            ' controls.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The Session key is the second segment of HdnPageQryStrVal followed by PrntTlBarAXN,
            ' so each screen keeps its own stored parent toolbar action.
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
    ''' What gets cleared depends on the flags the previous action left: after cancel both groups
    ''' are cleared, after add only non-key controls, after edit neither, while the dataset is
    ''' always cleared.
    ''' </summary>
    Private Sub ProcClearAction()

        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' RegisterStartupScript keeps only the first script for a key, so focus is moved
                ' only when no "focus" script is registered yet, and an earlier SetFocus call
                ' wins.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If

            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then FnClearParentFrmCtls()
                ' Checked again because the key-control focus step may already have claimed the
                ' "focus" script for this response.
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
    ''' FnRetValues returns "-1" on success, and any other value sends the user to the message page
    ''' for the current ToolTxt action instead of loading the record.
    ''' </summary>
    Private Sub ProcEditAction()

        Try
            Dim strval As Object = FnRetValues()
            If strval <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ' For a modified record, the D|Y and P|Y entries are placed after the action
                ' prefix: with ToolTxt "E" and an earlier value "X" the result is "E#D|Y:P|Y:X",
                ' otherwise "E#X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + "D|Y" + ":" + "P|Y" + ":" + HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                End If

                ' Both flags False keep the loaded key and non-key values through a later clear.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' The HDNDisableAll value "Y" keeps the record read-only in edit mode while the
                ' buttons stay enabled.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If
            End If

        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Non-key controls are emptied before FnRetriveFromDs so stale values are not kept, and
    ''' ClrNonKeyFlds stays True so a later clear wipes only the non-key group.
    ''' </summary>
    Private Sub ProcAddAction()

        Try
            Dim strval As Object = FnRetValues()
            If strval <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else

                If IsChildPage = False Then FnClearParentFrmCtls()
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
    ''' Segments 1 to 4 of HdnPageQryStrVal become the MID, SCR, MPT and ACR query values, and a
    ''' child page also gets CHILD=YES.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()

        Try
            Dim MenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim ScreenCode As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim ActionCat As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim StrScrArgs As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            Dim strval As Object = FnRetValues()
            If strval <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu records whether the open succeeded, "N" on failure and "Y" before
                ' redirecting.
                ViewState("DoLdCMenu") = "N"
            Else
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage Then
                    ' Passing False to Response.Redirect lets the rest of the page lifecycle run
                    ' instead of ending the response at once.
                    Response.Redirect(StrOpenPageName + "?ACR=" + StrScrArgs + "&MID=" + MenuId + "&SCR=" + ScreenCode + "&MPT=" + ActionCat + "&SCRTYP=" + StrScrType + "&CHILD=YES", False)

                Else
                    Response.Redirect(StrOpenPageName + "?ACR=" + StrScrArgs + "&MID=" + MenuId + "&SCR=" + ScreenCode + "&MPT=" + ActionCat + "&SCRTYP=" + StrScrType, False)
                End If
            End If
        Catch
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' ToolTxt is forced to "V", so the toolbar prefix and rebuilt toolbar show view mode, and all
    ''' entry and sub controls are disabled.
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
            ' SetFocus only focuses txtGetIt on the client if that element is not disabled.
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The toolbar type comes from ViewState ScrType when set, else "Y" for a page with a child
    ''' page, else "N", and the same value goes to HdnScrType and to both client toolbar calls.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strTbScrType As String
            Dim RegStr As String
            If ViewState("ScrType") <> Nothing Then
                strTbScrType = CType(ViewState("ScrType"), String)

            ElseIf blnHasChildPage = True Then
                strTbScrType = "Y"
            Else
                strTbScrType = "N"
            End If
            HdnScrType.Value = Trim(strTbScrType)
            RegStr = "<SCRIPT language='javascript'>" + "objTB.Build('" + Trim(strTbScrType) + "');" + "objTB.fnChangeTBBtn('" + Trim(strTbScrType) + "');" + "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", RegStr)
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Registered under the "focus" key that ProcClearAction checks, so one focus script at most is
    ''' sent per response.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)

        Try
            Dim RegStr As String
            RegStr = "<SCRIPT language='javascript'>" + _
                            "if (document.getElementById('" + ctrl + "').disabled == false){" + _
                            "document.getElementById('" + ctrl + "').focus()};" + _
                            "</SCRIPT>"
            'Do not give a space between ( and the control name, else the focus will not happen.
            RegisterStartupScript("focus", RegStr)

        Catch
            Throw
        End Try
    End Sub

#Region " Open Management Sub "

    ''' <summary>
    ''' The caller's text is wrapped unchanged in a script block, and the two keys let a default
    ''' task script and a regular one both be sent in the same response.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim RegStr As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", RegStr)
            Else
                RegisterStartupScript("DefaultOMTask", RegStr)
            End If
        Catch
            Throw

        End Try

    End Sub

    ''' <summary>
    ''' Each row of TBLOMTASK keeps its place but has its seven control-state columns set to empty
    ''' strings, and an empty table leaves the loop unrun.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

        Try
            Dim IntLoop As Integer
            Dim DRow As DataRow
            For IntLoop = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                DRow = dsFlds.Tables("TBLOMTASK").Rows(IntLoop)
                DRow("CTLID") = ""
                DRow("ENABLE") = ""
                DRow("VISIBLE") = ""
                DRow("READONLY") = ""
                DRow("ROWHIDE") = ""
                DRow("CLEARCTL") = ""
                DRow("FOCUSTOCTRL") = ""
            Next
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Each view row's Name carries the menu id and one separator character in front of the control
    ''' name, which Mid with length plus 2 strips: with menu id "M1" and Name "M1_BrID" the search
    ''' is for PageCtlName "BrID".
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)

        Dim xmlNodeLst As XmlNodeList
        Dim xmlNode As XmlNode
        Dim strSrch As String
        Dim IntLoop As Integer
        Dim HitIndex As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

        Try
            For IntLoop = 0 To DView.Count - 1
                strSrch = "DETAIL/Table[PageCtlName='" + Mid(CType(DView.Item(IntLoop).Item("Name"), String), HitIndex.Length + 2) + "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(strSrch)
                If IsNothing(xmlNode) = False Then
                    ' Only the first PageCtlCaption under the matched Table element receives the
                    ' row's Value, and rows with no matching control are skipped.
                    xmlNodeLst = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeLst.Count > 0 Then
                        xmlNodeLst.Item(0).InnerText = CType(DView.Item(IntLoop).Item("Value"), String)
                    End If
                End If
            Next

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)

        Dim ds As New DataSet
        Dim tabLoop As Integer
        Dim tabcount As Integer
        Dim rel As DataRelation
        Dim strxml As String
        Dim MenuId As String
        Dim doc As New XmlDocument

        Try

            ' A MID in the query string takes priority over the first segment of HdnPageQryStrVal.
            If Not Request.QueryString("MID") = "" Then
                MenuId = Request.QueryString("MID")
            Else
                MenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, the screen code, the formatted date, two
            ' spaces and the time of day.
            ds = ObjOmMgr.FnGetChildMnuDetl(CType(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date(), Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), String), StrToolTxt, CType(Session("evUsrId"), String), MenuId, CType(Session("evJobRole"), String))
            '''''''Rename the tables in the  dataset , without renaming the tables,when the dataset is returned as xml, the second table is not returned when having a loop  by setting the nested=true.
            ds.DataSetName = "menubars"

            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                ' A first column named Exit signals no child menu, so the menu is hidden and
                ' nothing else is built.
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If ds.Tables.Count > 1 Then
                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If

                ds.Tables(1).TableName = "items"
                ' Passing True creates constraints, so the parent column must hold unique values,
                ' and Nested makes each child row appear inside its parent in the XML.
                rel = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(rel)
                rel.Nested = True
            End If

            tabcount = ds.Tables.Count - 1

            ' Tables from index 1 are renamed items1, items2 and so on, overwriting the "items"
            ' name given just above, and each table's second column is linked to the next table's
            ' first column.
            For tabLoop = 1 To tabcount
                ds.Tables(tabLoop).TableName = "items" & tabLoop
                If tabLoop + 1 <= ds.Tables.Count - 1 Then
                    rel = New DataRelation("items" & tabLoop, ds.Tables(tabLoop).Columns(1), ds.Tables(tabLoop + 1).Columns(0), True)
                    ds.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next
            strxml = ds.GetXml
            ' All itemsN tags are then renamed to items, so every menu level uses one element
            ' name: with tables menus, items1 and items2 both child levels come out as items
            ' elements.
            If ds.Tables.Count > 1 Then
                tabcount = ds.Tables.Count - 1
                For tabLoop = 1 To tabcount
                    strxml = Replace(strxml, "<items" & tabLoop & ">", "<items>")
                    strxml = Replace(strxml, "</items" & tabLoop & ">", "</items>")
                Next
            End If

            ' With no tables the XML control is left as it was.
            If ds.Tables.Count > 0 Then
                doc.LoadXml(strxml)
                Xml2.Document = doc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Backslashes are doubled so the path survives inside the single-quoted JavaScript string, and
    ''' the report opens in a 450 by 400 popup named OpenReport.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim scriptString As String = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport','width=450" + "," + "height=400" + "," + "menubar=yes" + "," + "resizable=yes" + "," + "status=no" + "," + "location=no" + "," + "titlebar=no" + "," + "scrollbars=yes" + "," + "modal=yes'" + ")" + "</script>"
            RegisterStartupScript("OpenReport", scriptString)

        Catch
            Throw
        End Try

    End Sub
#End Region
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim IndexId As String
        Dim StrAData As String


        Try
            IndexId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)


            ' The page caption has an empty default, so when no caption text is found the product
            ' name from ObjDAL is shown instead.
            StrAData = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(IndexId & "_PGCaption", strlang, "CAPTION"))
            If StrAData = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(IndexId)
            Else
                LTXTPGCaption.Text = StrAData
            End If

            ' Each label is given its English default, the control suffix, and the CAPTION
            ' resource looked up as menu id, underscore and suffix in the current language.
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(IndexId & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(IndexId & "_FASTxnID", strlang, "CAPTION"))

            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(IndexId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(IndexId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(IndexId & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(IndexId & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(IndexId & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(IndexId & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(IndexId & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(IndexId & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(IndexId & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(IndexId & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(IndexId & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try

    End Sub

#End Region

End Class
End Namespace
