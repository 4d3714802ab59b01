' Code-behind for a general-ledger head page that moves one record between the form's controls and
' the shared DataSet dsFlds. In dsFlds every table holds a single row 0, and every column is a
' string. FnInitDataset builds that schema. FnAssignToDataset and FnRetriveFromDs copy values from
' controls into row 0 and back, and FnClearDataset and FnClearCtls blank either side.
' FnShowNonKeyFlds switches the page between entering the key (GLHeadId and the tree) and editing
' the detail fields. FnExecuteValues and FnPrintValues copy the controls in, stamp evDateTime,
' send dsFlds through objOMan, load the reply back into dsFlds, then run FnExecuteTask.
Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.UI.Page
Imports System.Web.UI
Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds dsFlds with six tables, each holding one row, so other methods can always address
    ''' Rows(0). The row is added before the columns, so every field of that row starts as DBNull.
    ''' FnRetriveFromDs therefore passes each value through FnChkDBNull.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            dsFlds = New Data.DataSet
            dsFlds.DataSetName = "DETAIL"
            Dim drDBRow As Data.DataRow
            Dim dcColRow As Data.DataColumnCollection
            ' TBLCONTROL holds state that belongs to the page rather than the record: the tree's
            ' selected node, the tree XML and the operating branch.
            dsFlds.Tables.Add("TBLCONTROL")
            drDBRow = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("TBLCONTROL").Columns
            With dcColRow
                .Add("GLHeadDet_TreeValue", System.Type.GetType("System.String"))
                .Add("GLHeadDet_TreeData", System.Type.GetType("System.String"))
                .Add("OprBrID", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("FAS_tGLHead")
            drDBRow = dsFlds.Tables("FAS_tGLHead").NewRow
            dsFlds.Tables("FAS_tGLHead").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("FAS_tGLHead").Columns
            With dcColRow
                .Add("GLHeadId", System.Type.GetType("System.String"))
                .Add("HeadName", System.Type.GetType("System.String"))
                .Add("HeadType", System.Type.GetType("System.String"))
                .Add("HeadCatg", System.Type.GetType("System.String"))
                .Add("DTopLvlHeadId", System.Type.GetType("System.String"))
                .Add("TopLvlHeadId", System.Type.GetType("System.String"))
                .Add("PostedHead", System.Type.GetType("System.String"))
                .Add("DirectPosting", System.Type.GetType("System.String"))
                .Add("MultiCyId", System.Type.GetType("System.String"))
                .Add("CyId", System.Type.GetType("System.String"))
            End With
            ' "Fas_tGlHead" is a separate table from "FAS_tGLHead" that differs only in letter
            ' case. DataSet lookup matches exact case first when both exist, so every reference
            ' must keep this exact spelling to reach the HasLwLvl table.
            dsFlds.Tables.Add("Fas_tGlHead")
            drDBRow = dsFlds.Tables("Fas_tGlHead").NewRow
            dsFlds.Tables("Fas_tGlHead").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("Fas_tGlHead").Columns
            With dcColRow
                .Add("HasLwLvl", System.Type.GetType("System.String"))
            End With
            dsFlds.Tables.Add("FAS_tGLCatgMst")
            drDBRow = dsFlds.Tables("FAS_tGLCatgMst").NewRow
            dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("FAS_tGLCatgMst").Columns
            With dcColRow
                .Add("CatgId", System.Type.GetType("System.String"))
                .Add("CatgName", System.Type.GetType("System.String"))
            End With
            ' TBLCONTROLDEF carries the values of the hidden fields HDU_PK_ID, URL, DynTlBrChange
            ' and DisableAll through the round trip.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            drDBRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcColRow
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
                .Add("DisableAll", System.Type.GetType("System.String"))
            End With
            ' TBLOMTASK gets columns describing how individual controls should be set: enable,
            ' visible, read-only, row hide, clear and focus. This method never fills them; they
            ' are left for FnGetOMTaskGroup and ProcClearOMTaskDS.
            dsFlds.Tables.Add("TBLOMTASK")
            drDBRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(drDBRow)
            dcColRow = dsFlds.Tables("TBLOMTASK").Columns
            With dcColRow
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Copies the current control values into row 0 of each table. Each table is first checked for
    ''' at least one row and given one if it is empty, so the With blocks never index a missing row.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try
            Dim drFlds0, drFlds1, drFlds2, drFlds3, drFlds4 As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drFlds0 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds0)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The tree's selection is stored as the selected node's string form, and the
                ' tree's whole XML goes with it so FnRetriveFromDs can rebuild the tree.
                .Item("GLHeadDet_TreeValue") = TREGLHeadDet.SelectedNode.ToString
                .Item("GLHeadDet_TreeData") = TREGLHeadDet.XMLData
                .Item("OprBrID") = HDNOprBrID.Value
            End With
            If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then
                drFlds1 = dsFlds.Tables("FAS_tGLHead").NewRow
                dsFlds.Tables("FAS_tGLHead").Rows.Add(drFlds1)
            End If
            With dsFlds.Tables("FAS_tGLHead").Rows(0)
                .Item("GLHeadId") = TXTGLHeadId.Text
                .Item("HeadName") = VLBHeadName.Text
                .Item("HeadType") = VLBHeadType.Text
                .Item("HeadCatg") = VLBHeadCatg.Text
                .Item("DTopLvlHeadId") = DVLBTopLvlHeadId.Text
                .Item("TopLvlHeadId") = VLBTopLvlHeadId.Text
                ' Check boxes are stored through FnRtnBlnValue, and FnRetriveFromDs reads them
                ' back with FnSetBlnValue, so both sides must use the same representation.
                .Item("PostedHead") = FnRtnBlnValue(CHKPostedHead)
                .Item("DirectPosting") = FnRtnBlnValue(CHKDirectPosting)
                .Item("MultiCyId") = FnRtnBlnValue(CHKMultiCyId)
                ' A currency must be selected before this runs. With no selection, SelectedItem is
                ' Nothing, reading .Value throws, and the Catch rethrows the error to the caller.
                .Item("CyId") = CBOCyId.SelectedItem.Value
            End With
            If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then
                drFlds2 = dsFlds.Tables("Fas_tGlHead").NewRow
                dsFlds.Tables("Fas_tGlHead").Rows.Add(drFlds2)
            End If
            With dsFlds.Tables("Fas_tGlHead").Rows(0)
                .Item("HasLwLvl") = TXTHasLwLvl.Text
            End With
            If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then
                drFlds3 = dsFlds.Tables("FAS_tGLCatgMst").NewRow
                dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drFlds3)
            End If
            With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                .Item("CatgId") = TXTCatgId.Text
                .Item("CatgName") = TXTCatgName.Text
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drFlds4 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds4)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                .Item("DisableAll") = HDNDisableAll.Value
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                ' drFlds0 is reused here only as a holder for the new TBLOMTASK row.
                drFlds0 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds0)
            End If
            ' Runs only after TBLOMTASK is sure to have a row.
            Call ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Mirror of FnAssignToDataset: fills the status labels, then pushes row 0 of each table back
    ''' into its controls. Rows are created when missing, so an empty table yields blank controls
    ''' instead of an error.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            ' The four status labels come from the ev* entries through FnRtnColValue, not from
            ' dsFlds tables.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim drFlds0, drFlds1, drFlds2, drFlds3, drFlds4 As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drFlds0 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds0)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' The selected node is restored before XMLData is assigned. Both values come from
                ' the TBLCONTROL row written by FnAssignToDataset.
                TREGLHeadDet.SelectedNode = FnChkDBNull(.Item("GLHeadDet_TreeValue"), "String")
                TREGLHeadDet.XMLData = FnChkDBNull(.Item("GLHeadDet_TreeData"), "String")
                HDNOprBrID.Value = FnChkDBNull(.Item("OprBrID"), "String")
            End With
            If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then
                drFlds1 = dsFlds.Tables("FAS_tGLHead").NewRow
                dsFlds.Tables("FAS_tGLHead").Rows.Add(drFlds1)
            End If
            With dsFlds.Tables("FAS_tGLHead").Rows(0)
                TXTGLHeadId.Text = FnChkDBNull(.Item("GLHeadId"), "String")
                VLBHeadName.Text = FnChkDBNull(.Item("HeadName"), "String")
                VLBHeadType.Text = FnChkDBNull(.Item("HeadType"), "String")
                VLBHeadCatg.Text = FnChkDBNull(.Item("HeadCatg"), "String")
                DVLBTopLvlHeadId.Text = FnChkDBNull(.Item("DTopLvlHeadId"), "String")
                VLBTopLvlHeadId.Text = FnChkDBNull(.Item("TopLvlHeadId"), "String")
                FnSetBlnValue(CHKPostedHead, FnChkDBNull(.Item("PostedHead"), "String"))
                FnSetBlnValue(CHKDirectPosting, FnChkDBNull(.Item("DirectPosting"), "String"))
                FnSetBlnValue(CHKMultiCyId, FnChkDBNull(.Item("MultiCyId"), "String"))
                ' Clears the previous selection first so that only the stored currency ends up
                ' selected. The stored CyId must match an item value in CBOCyId. If it does not,
                ' FindByValue returns Nothing and setting Selected throws. An empty CyId, as
                ' written by FnClearDataset, works only if the list has an item whose value is
                ' empty.
                CBOCyId.ClearSelection()
                CBOCyId.Items.FindByValue(FnChkDBNull(.Item("CyId"), "String")).Selected = True
            End With
            If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then
                drFlds2 = dsFlds.Tables("Fas_tGlHead").NewRow
                dsFlds.Tables("Fas_tGlHead").Rows.Add(drFlds2)
            End If
            With dsFlds.Tables("Fas_tGlHead").Rows(0)
                TXTHasLwLvl.Text = FnChkDBNull(.Item("HasLwLvl"), "String")
            End With
            If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then
                drFlds3 = dsFlds.Tables("FAS_tGLCatgMst").NewRow
                dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drFlds3)
            End If
            With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                TXTCatgId.Text = FnChkDBNull(.Item("CatgId"), "String")
                TXTCatgName.Text = FnChkDBNull(.Item("CatgName"), "String")
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drFlds4 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds4)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drFlds0 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds0)
            End If
            ' Runs after every table row has been applied to its control, with TBLOMTASK sure to
            ' have a row.
            Call FnGetOMTaskGroup(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Has an empty Try body, so calling it changes nothing on this page.
    ''' </summary>
    Public Function FnClearParentFrmCtls()
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks the non-key controls only: TXTGLHeadId is cleared by FnClearKeyCtls, and the tree and
    ''' HDNOprBrID are left untouched. DVLBTopLvlHeadId is cleared here even though FnEnableCtls
    ''' never toggles it.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            VLBHeadName.Text = ""
            VLBHeadType.Text = ""
            VLBHeadCatg.Text = ""
            DVLBTopLvlHeadId.Text = ""
            VLBTopLvlHeadId.Text = ""
            FnSetBlnValue(CHKPostedHead, False)
            FnSetBlnValue(CHKDirectPosting, False)
            FnSetBlnValue(CHKMultiCyId, False)
            CBOCyId.ClearSelection()
            TXTHasLwLvl.Text = ""
            TXTCatgId.Text = ""
            TXTCatgName.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls()
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Clears only the key text box; the tree selection that also acts as a key control stays as it
    ''' is.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try
            TXTGLHeadId.Text = ""
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves focus to VLBHeadName only when FnEnableCtls has left it enabled. Both branches do the
    ''' same thing, so IsChildPage has no effect here.
    ''' </summary>
    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage = True Then
                If VLBHeadName.Enabled Then Call SetFocus("VLBHeadName")
            Else
                If VLBHeadName.Enabled Then Call SetFocus("VLBHeadName")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Toggles the editable detail controls together. DVLBTopLvlHeadId and the hidden fields are
    ''' not included, so their enabled state never changes here.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            VLBHeadName.Enabled = Enabled
            VLBHeadType.Enabled = Enabled
            VLBHeadCatg.Enabled = Enabled
            VLBTopLvlHeadId.Enabled = Enabled
            CHKPostedHead.Enabled = Enabled
            CHKDirectPosting.Enabled = Enabled
            CHKMultiCyId.Enabled = Enabled
            CBOCyId.Enabled = Enabled
            TXTHasLwLvl.Enabled = Enabled
            TXTCatgId.Enabled = Enabled
            TXTCatgName.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Like the other FnEnable*ParentFrm* methods and FnEnableSubCtls, this has an empty body and
    ''' is a no-op on this page.
    ''' </summary>
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The key controls are the tree and the GLHeadId box. FnShowNonKeyFlds always passes them the
    ''' opposite flag from the detail controls.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TREGLHeadDet.Enabled = Enabled
            TXTGLHeadId.Enabled = Enabled
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' TTFTXTGLHeadId is an HTML control, so it is turned off through Disabled rather than Enabled.
    ''' Its CSS class is switched to match: "find" when active, "finddisabled" when off.
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            TTFTXTGLHeadId.Disabled = Not (Enabled)
            TTFTXTGLHeadId.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTGLHeadId.Attributes.Add("Class", "find")
            Else
                TTFTXTGLHeadId.Attributes.Add("Class", "finddisabled")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' When SetXml is True, copies the named column of row 0 in TableName into the Hdnxml hidden
    ''' field. The table must have a row, or Rows(0) throws. When SetXml is False, nothing happens.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
            Else
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets row 0 of each table to empty strings, creating rows where missing, without touching
    ''' the controls. GLHeadDet_TreeData is not reset, so the tree XML survives a clear while its
    ''' selected value and OprBrID are blanked.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim drFlds0, drFlds1, drFlds2, drFlds3, drFlds4 As Data.DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                drFlds0 = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drFlds0)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("GLHeadDet_TreeValue") = ""
                .Item("OprBrID") = ""
            End With
            If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then
                drFlds1 = dsFlds.Tables("FAS_tGLHead").NewRow
                dsFlds.Tables("FAS_tGLHead").Rows.Add(drFlds1)
            End If
            With dsFlds.Tables("FAS_tGLHead").Rows(0)
                .Item("GLHeadId") = ""
                .Item("HeadName") = ""
                .Item("HeadType") = ""
                .Item("HeadCatg") = ""
                .Item("DTopLvlHeadId") = ""
                .Item("TopLvlHeadId") = ""
                ' Check-box columns become empty strings, not a false value. Reading them back
                ' through FnSetBlnValue then depends on how that method treats "".
                .Item("PostedHead") = ""
                .Item("DirectPosting") = ""
                .Item("MultiCyId") = ""
                .Item("CyId") = ""
            End With
            If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then
                drFlds2 = dsFlds.Tables("Fas_tGlHead").NewRow
                dsFlds.Tables("Fas_tGlHead").Rows.Add(drFlds2)
            End If
            With dsFlds.Tables("Fas_tGlHead").Rows(0)
                .Item("HasLwLvl") = ""
            End With
            If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then
                drFlds3 = dsFlds.Tables("FAS_tGLCatgMst").NewRow
                dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drFlds3)
            End If
            With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                .Item("CatgId") = ""
                .Item("CatgName") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                drFlds4 = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drFlds4)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drFlds0 = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drFlds0)
            End If
            Call ProcClearOMTaskDS(dsFlds)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches between key mode and detail mode. For example, with ShwNonKeyflds = True on a page
    ''' that is not a child page: the parent's detail controls are enabled and its key controls
    ''' disabled; this page's detail controls are enabled; the tree and TXTGLHeadId are disabled;
    ''' the lookup icon gets "finddisabled"; and focus goes to VLBHeadName.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            ' On a child page, every parent-form control group is disabled whatever the mode, so
            ' only this page's own controls follow ShwNonKeyflds.
            If IsChildPage Then
                Call FnEnableParentFrmCtls(False)
                Call FnEnableParentFrmSubCtls(False)
                Call FnEnableParentFrmKeyCtls(False)
                Call FnEnableParentFrmSubKeyCtls(False)
            Else
                Call FnEnableParentFrmCtls(ShwNonKeyflds)
                Call FnEnableParentFrmSubCtls(ShwNonKeyflds)
                Call FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                Call FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))
            End If
            Call FnEnableCtls(ShwNonKeyflds)
            Call FnEnableSubCtls(ShwNonKeyflds)
            Call FnEnableKeyCtls(Not (ShwNonKeyflds))
            Call FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            ' In a single-line If, the Else binds to the inner If. So when IsSetFocus is False, no
            ' focus call is made at all. When it is True, the chosen mode decides between the
            ' first detail control and the first key control.
            If IsSetFocus Then If ShwNonKeyflds Then Call FnFocusToFirstCtl() Else Call FnFocusToFirstKCtl()
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Moves focus to TXTGLHeadId only when FnEnableKeyCtls has left it enabled. Both branches do
    ''' the same thing, so IsChildPage has no effect here.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                If TXTGLHeadId.Enabled Then Call SetFocus("TXTGLHeadId")
            Else
                If TXTGLHeadId.Enabled Then Call SetFocus("TXTGLHeadId")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Saves the record. The controls are copied into dsFlds first, so the data sent to the server
    ''' matches the form. The server's reply is then loaded back into dsFlds before FnExecuteTask
    ''' runs.
    ''' </summary>
    Public Function FnExecuteValues() As Object
        Try
            Call FnAssignToDataset()
            ' evDateTime is set to the date in Global_asax.DateFormat, two spaces, then TimeSpan
            ' text for the time of day. For example, the time part is "14:05:09.1234567" when the
            ' fractional second is not zero.
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrString() As String
            ' dsFlds and the ColnEntVar entries are serialised to XML and passed to FnSetToDB. The
            ' returned array must have at least two elements: element 0 becomes this method's
            ' result, and element 1 is the reply XML.
            ArrString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            ' Loads the reply XML back into dsFlds and ColnEntVar, using StrDetXmlSchema. Any
            ' error text goes into StrRtnErrMsg rather than being thrown.
            objXmlMsg.FuncGetXMLString(ArrString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = ArrString(0)
            Call FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Runs the same steps as FnExecuteValues, in the same order, and returns element 0 of the
    ''' FnSetToDB result. Any change to the save sequence has to be made in both methods to keep
    ''' them matching.
    ''' </summary>
    Public Function FnPrintValues() As Object
        Try
            Call FnAssignToDataset()
            Call FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim ArrString() As String
            ArrString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(ArrString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = ArrString(0)
            Call FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
End Namespace
