#Region "Imports"
Imports System.Web.UI
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.Global_asax
#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add
    Inherits System.Web.UI.Page

#Region "Global Variable Declaration"

#End Region

#Region "Controls"
#End Region

#Region "ProcCancelAction"
    Private Sub ProcCancelAction()
        Try

            ''-----------------------------------------------------------------------
            '' Description      : This function will get called on page 
            ''                    Cancelation to clear the error message if any
            ''----------------------------------------------------------------------

            ''if the page is not in Child Page Mode then clear the
            ''Parent Form's Control and Keys.
            If IsChildPage = False Then FnClearParentFrmCtls()
            If IsChildPage = False Then FnClearParentFrmKeyCtls()

            ''Clear the Record Status and Record Modifed Status
            sbRecStatus.InnerText = ""

            sbRecModifiedStatus.InnerText = ""

            sbModifiedBy.InnerText = ""

            sbModifiedDate.InnerText = ""

            ' The stored column values are cleared as well as the status bar cells.
            FnChangeColValues("evRecStatus", "", False)

            FnChangeColValues("evRecModifiedStatus", "", False)

            FnChangeColValues("evModifiedBy", "", False)

            FnChangeColValues("evModifiedDate", "", False)


            ''Making the XML menu to Invisible..
            Xml2.Visible = False

            ''Setting view state variables values to clear Key & Non-Key fields
            ViewState("ClrKeyFlds") = True

            ViewState("ClrNonKeyFlds") = True

            ''Setting the focus to first key control
            ViewState("FocusToCtrl") = Nothing

            ' The parent toolbar action is kept per screen, keyed by the screen id plus
            ' "PrntTlBarAXN".
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            ViewState("OMTaskGroup") = Nothing

            FnChangeColValues("evTaskName", "", False)

            ''Clear all the controls  
            FnClearCtls()

            ''Clearing the dataset (DS)
            FnClearDataset()

            ''Clear the key control 
            FnClearKeyCtls()

            ''Disable all non-key controls
            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcClearAction"
    Private Sub ProcClearAction()
        Try
            ''-----------------------------------------------------------------------
            '' Description      : This function will get called on page 
            ''                    Clear action to clear the key and non-key fields
            ''----------------------------------------------------------------------
            ''if the clear key is set to true 
            If ViewState("ClrKeyFlds") = True Then
                ''Clear the Key controls
                FnClearKeyCtls()

                ''if the page is not in Child Page Mode 
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' SetFocus registers its script under the key "focus", and a second registration
                ' under the same key is ignored. Checking first means the key-control focus, set
                ' before the non-key branch below, takes precedence over the first-control focus.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()

            End If

            ''If clear non-key fields is set to true then
            If ViewState("ClrNonKeyFlds") = True Then
                ''Clear all the controls  
                FnClearCtls()

                ''if the page is not in Child Page Mode 
                If IsChildPage = False Then FnClearParentFrmCtls()

                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()

            End If

            ''Clearing the dataset (DS)
            FnClearDataset()
        Catch
            Throw
        End Try

    End Sub
#End Region

#Region "ProcEditAction"
    Private Sub ProcEditAction()
        Dim ErrorMessage As Object
        Try

            ''-----------------------------------------------------------------------

            '' Description      : This function will get called on selecting 
            ''                    edit button 

            ''----------------------------------------------------------------------
            ''---- Check if there is any parameter, returns "-1" if none
            ErrorMessage = FnRetValues()

            ' FnRetValues returns "-1" when there is nothing pending. Any other value shows the
            ' message page and leaves the record untouched.
            If ErrorMessage <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)

                Exit Sub
            End If

            ''Fill data from DataSet
            FnRetriveFromDs()
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then

                ' The current action and "#" are put in front of the existing value, so earlier
                ' values stay at the tail. When the record is marked modified, the "D|Y:P|Y:"
                ' entries are inserted between them.
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
            Else

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If
            ''Setting view state variables values to clear Key & Non-Key fields
            ViewState("ClrKeyFlds") = False

            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)

            ''Enable all the control fields 
            FnEnableBtnCtls(True)
            ' Buttons are enabled first. With HDNDisableAll set to "Y", the data controls,
            ' including those inside frames, are then disabled again.
            If HDNDisableAll.Value = "Y" Then

                ''Disable all the control fields 
                FnEnableCtls(False)
                ''Disable all the control fields  in side the frames
                FnEnableSubCtls(False)
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcAddAction"
    Private Sub ProcAddAction()
        Dim ErrorMessage As Object
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This function will get called on selecting ADD button

            ''----------------------------------------------------------------------

            ''---- Check if there is any parameter, returns "-1" if none
            ErrorMessage = FnRetValues()

            If ErrorMessage <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If

            ''if the page is not in Child Page Mode then Clear Parent Form
            If IsChildPage = False Then FnClearParentFrmCtls()

            ''Clear all the controls  
            FnClearCtls()

            ''Fill the Default value from the configuration
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            ''Setting view state variables values to clear Key & Non-Key fields
            ViewState("ClrKeyFlds") = False

            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            ''Enable all the control fields 
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcMainPgOpenAction"
    Private Sub ProcMainPgOpenAction()
        Dim ErrorMessage As Object
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This function will get called on loading the page

            ''----------------------------------------------------------------------
            Dim StrModuleId As String
            Dim StrScrId As String
            Dim StrMainPageId As String

            ' The hidden page value holds the module id at position 1, the screen id at 2, the
            ' main page id at 3 and the acronym at 4.
            StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMainPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strAcronym As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            ErrorMessage = FnRetValues()

            If ErrorMessage <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)

                ' On a pending message the context menu is not loaded and the page does not
                ' redirect.
                ViewState("DoLdCMenu") = "N"
                Exit Sub

            End If

            ''Add Entity Columns into Storage
            AsgnEntColintoStorage()

            ''Add DataSet into Session
            AsgnDsfldsintoSession()

            ViewState("DoLdCMenu") = "Y"

            If IsChildPage = True Then
                ' Passing False does not end the response, so the redirect does not throw
                ' ThreadAbortException inside this Try. Code after this call still runs. Only
                ' child pages get CHILD=YES.
                Response.Redirect(StrOpenPageName & "?ACR=" & strAcronym & "&MID=" & StrModuleId & "&SCR=" & StrScrId & "&MPT=" & StrMainPageId & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & strAcronym & "&MID=" & StrModuleId & "&SCR=" & StrScrId & "&MPT=" & StrMainPageId & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcViewPgOpenAction"
    Private Sub ProcViewPgOpenAction()
        Try

            ''-----------------------------------------------------------------------

            '' Description      : The function will get called when the page is opened in view mode
            ''                    ( that is coming from push mode)

            ''----------------------------------------------------------------------

            ToolTxt.Value = "V"

            FnChangeToPreTBAction()

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)

            ''Disable all the control fields 
            FnEnableCtls(False)
            ''Disable all the control fields  in side the frames
            FnEnableSubCtls(False)

            ''Enable all the control fields 
            FnEnableBtnCtls(True)
            ' SetFocus only focuses txtGetIt if it is enabled, so this is harmless when it is
            ' disabled.
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try
    End Sub
#End Region


#Region "FnChangeToPreTBAction"
    Private Sub FnChangeToPreTBAction()
        Try
            ''-----------------------------------------------------------------------

            '' Description      : The purpose of this function is to rebuild the toolbar
            ''                    for the current screen type

            Dim strScr As String
            Dim ScrType As String

            ' A screen type already kept in view state wins. Otherwise it is "Y" when the page has
            ' a child page and "N" when it does not.
            If ViewState("ScrType") <> Nothing Then
                ScrType = ViewState("ScrType")
            Else
                If blnHasChildPage = True Then
                    ScrType = "Y"
                Else
                    ScrType = "N"
                End If
            End If

            HdnScrType.Value = Trim(ScrType)

            ' The same trimmed type is passed to Build and then fnChangeTBBtn. The client-side
            ' objTB object must exist when this startup script runs.
            strScr = "<SCRIPT language='javascript'>objTB.Build('" & Trim(ScrType) & "')" & ";" & "objTB.fnChangeTBBtn('" & Trim(ScrType) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScr)

        Catch
            Throw
        End Try

    End Sub
#End Region

#Region "SetFocus"
    Private Sub SetFocus(ByVal ctrl As String)
        Try

            ''-----------------------------------------------------------------------

            '' Description      : The purpose of this function is to set the focus
            ''                    to the given control if it is enabled.

            ''----------------------------------------------------------------------

            Dim fstr As String
            ' The script focuses the control only when it is not disabled. The id must exist on
            ' the rendered page, or getElementById returns null and the script fails.
            fstr = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", fstr)

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "ProcRegStartOMTask"
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will call the OM Task as per
            ''                    the sequence defined in the OM 

            '' Parameters     : ByVal strTaskGroup As String  - Task to be called

            ''----------------------------------------------------------------------

            Dim strTaskScrType As String

            ' The task text is placed inside the script block as it is.
            strTaskScrType = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            ' The two keys let a normal task and a default task both be registered in one request.
            ' A second task under the same key is ignored.
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", strTaskScrType)
            Else
                RegisterStartupScript("DefaultOMTask", strTaskScrType)
            End If

        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcClearOMTaskDS"
    ''' <summary>
    ''' The parameter shadows the page-level dsFlds. The table TBLOMTASK must exist in it.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim i As Integer
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will clear the dataset which holds the OM task

            '' Parameters     : ByRef dsFlds As DataSet - Dataset which holds the OM task

            ''-----------------------------------------------------------------------

            ''- Loop through the records and clear the task

            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1

                Dim oOmRow As DataRow

                oOmRow = dsFlds.Tables("TBLOMTASK").Rows(i)

                ''Assign to Dataset 

                oOmRow("CTLID") = ""
                oOmRow("ENABLE") = ""
                oOmRow("VISIBLE") = ""
                oOmRow("READONLY") = ""
                oOmRow("ROWHIDE") = ""
                oOmRow("CLEARCTL") = ""
                oOmRow("FOCUSTOCTRL") = ""


                oOmRow = Nothing
            Next

        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcAsgnCaptn"
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim StrModuleId As String
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will assign the captions from the view
            ''                    to the matching page controls in the xml doc.

            ''-----------------------------------------------------------------------
            Dim i As Integer
            Dim objNodeList As System.Xml.XmlNodeList
            Dim objNode As System.Xml.XmlNode
            Dim strXPath As String
            StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            For i = 0 To DView.Count - 1
                strXPath = "DETAIL/Table[PageCtlName='" & Mid(DView(i)("Name"), StrModuleId.Length + 2) & "']/PageCtlName"
                objNode = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(objNode) Then
                    objNodeList = objNode.ParentNode.SelectNodes("PageCtlCaption")
                    ' Only the first PageCtlCaption under the matched control is updated. Names
                    ' with no matching node are skipped.
                    If objNodeList.Count > 0 Then objNodeList.Item(0).InnerText = DView(i)("Value")
                End If
            Next
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcChildMenu"
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will build the child menu for the
            ''                    given toolbar action and bind it to the Xml control.

            ''-----------------------------------------------------------------------
            Dim DRel As DataRelation
            Dim dsMenu As New DataSet
            Dim intTblCnt As Integer
            Dim i As Integer
            Dim StrModuleId As String
            Dim strXml As String
            Dim xmlMenu As New System.Xml.XmlDocument

            ' A module id in the query string wins. Otherwise the first value of the hidden page
            ' field is used.
            If Not Request.QueryString("MID") = "" Then
                StrModuleId = Request.QueryString("MID")
            Else
                StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument joins the user id, the screen id, today's date in the application
            ' date format, two spaces and the time of day. It changes on every call.
            dsMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), StrToolTxt, Session("evUsrId"), StrModuleId, Session("evJobRole"))
            dsMenu.DataSetName = "menubars"

            If dsMenu.Tables.Count > 0 Then
                dsMenu.Tables(0).TableName = "menus"
                ' A first column named "Exit" means there is no menu for this action. The Xml
                ' control is hidden and nothing is bound.
                If dsMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsMenu.Tables.Count > 1 Then
                ' An empty item table also hides the menu rather than binding a bar with no
                ' entries.
                If dsMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsMenu.Tables(1).TableName = "items"
                ' Table 0 column 0 is the parent key and table 1 column 0 the child key. With
                ' constraints on, the parent column must be unique and every child value must have
                ' a parent, or adding the relation throws.
                DRel = New DataRelation("items", dsMenu.Tables(0).Columns(0), dsMenu.Tables(1).Columns(0), True)
                dsMenu.Relations.Add(DRel)
                ' Nested relations make GetXml write each child row inside its parent row's
                ' element, which gives the menu its tree shape.
                DRel.Nested = True
            End If

            intTblCnt = dsMenu.Tables.Count - 1
            For i = 1 To intTblCnt
                ' Tables in one DataSet need distinct names, so level i is named "items" & i here.
                ' The numbered tags are turned back into plain "items" in the XML string further
                ' down. Table 1 is renamed after the "items" relation was added; the relation
                ' keeps its own name.
                dsMenu.Tables(i).TableName = "items" & i
                If i + 1 <= dsMenu.Tables.Count - 1 Then
                    ' Below the first level, column 1 of a level links to column 0 of the next
                    ' level. Example: with 4 tables, the links are 1->2 and 2->3, and table 3 gets
                    ' no relation.
                    DRel = New DataRelation("items" & i, dsMenu.Tables(i).Columns(1), dsMenu.Tables(i + 1).Columns(0), True)
                    dsMenu.Relations.Add(DRel)
                    DRel.Nested = True
                End If
            Next

            strXml = dsMenu.GetXml()

            If dsMenu.Tables.Count > 1 Then
                intTblCnt = dsMenu.Tables.Count - 1
                For i = 1 To intTblCnt
                    ' Every nesting level is written as an items element, whatever its depth.
                    ' Example: "<items2>" becomes "<items>".
                    strXml = Replace(strXml, "<items" & i & ">", "<items>")
                    strXml = Replace(strXml, "</items" & i & ">", "</items>")
                Next
            End If

            ' With no tables the Xml control is left as it was. An empty XML string would make
            ' LoadXml throw.
            If dsMenu.Tables.Count > 0 Then
                xmlMenu.LoadXml(strXml)
                Xml2.Document = xmlMenu
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcGenerateRpt"
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will open the report in a new window.

            ''-----------------------------------------------------------------------
            StrReportPath = StrReportPath.Replace("\", "\\")
            ' The fixed window name "OpenReport" makes later reports reuse the same window.
            Dim strScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", strScript)
        Catch
            Throw
        End Try
    End Sub
#End Region
#Region "ProcAsgnValToCaptn"


    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Dim strCaptn As String
        Dim StrModuleId As String
        Try
            ''-----------------------------------------------------------------------

            '' Description      : This subroutine will assign captions for controls on page.
            '' Parameters     : ByRef xmlDoc As System.Xml.XmlDocument - xml doc object bound to Xml ctrl

            ''-----------------------------------------------------------------------
            StrModuleId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Resource keys are the module id, "_" and the field name. Example: module "MOD" reads
            ' "MOD_PGCaption". The page caption is given no default text.
            strCaptn = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(StrModuleId + "_PGCaption", strlang, "CAPTION"))
            ' An empty caption falls back to the product name for the module.
            If strCaptn = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(StrModuleId)
            Else
                LTXTPGCaption.Text = strCaptn
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrModuleId + "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrModuleId + "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrModuleId + "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrModuleId + "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrModuleId + "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrModuleId + "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrModuleId + "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrModuleId + "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrModuleId + "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrModuleId + "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrModuleId + "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrModuleId + "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrModuleId + "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
#End Region


End Class
End Namespace
