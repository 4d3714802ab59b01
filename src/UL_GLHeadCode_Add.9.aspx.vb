' Moves data for one general-ledger head record between this page's controls and an in-memory
' DataSet held in the shared dsFlds field. FnInitDataset builds that DataSet first, because every
' other method reads or writes row 0 of its tables by name. FnAssignToDataset copies control
' values into the rows and FnRetriveFromDs copies them back onto the controls. FnClearCtls,
' FnClearKeyCtls and FnClearDataset blank one side or the other. The enable helpers, driven by
' FnShowNonKeyFlds, switch the form between key entry (head id and tree) and non-key entry (the
' rest of the head details).
#Region "Imports"
Imports System.Web.UI
Imports System.Web.UI.WebControls


Imports Tags = System.Web.TraceContext

Imports TTUtils.CommonUtils
Imports TTUtils.CommonValidator
Imports DO_FAS.CommonFAS_DO
Imports BOFAS.CommonFAS_BO
Imports DOFAS.FAS_DO
Imports BOFAS.FAS_BO
Imports System.Collections.Generic
Imports System.Web
'End of Within Module Imports
#End Region
Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page
#Region "Page Level Declarations"
    ''' <summary>
    ''' Must run before any other method in this region, since they all index dsFlds.Tables by name
    ''' and would fail on a missing table.
    ''' </summary>
    Public Function FnInitDataset() As Object
        Try
                ' Replaces any previous DataSet, so values assigned earlier are discarded.
                dsFlds = New DataSet()
                Dim dtblTbl As DataTable
                Dim dColTbl As DataColumnCollection
                Dim drowTbl As DataRow
                dsFlds.DataSetName = "DETAIL"
                dsFlds.Tables.Add("TBLCONTROL")
                ' The row is added before its columns, so each column added afterwards starts as
                ' DBNull in row 0; FnRetriveFromDs passes every value through FnChkDBNull for that
                ' reason.
                drowTbl = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("TBLCONTROL").Columns
                With dColTbl
                      ' Every column in all six tables is typed String, so flags, ids and XML are
                      ' all stored as text.
                      .Add("GLHeadDet_TreeValue", System.Type.GetType("System.String"))
                      .Add("GLHeadDet_TreeData", System.Type.GetType("System.String"))
                      .Add("OprBrID", System.Type.GetType("System.String"))
                End With
                dColTbl = Nothing

                dsFlds.Tables.Add("FAS_tGLHead")
                drowTbl = dsFlds.Tables("FAS_tGLHead").NewRow
                dsFlds.Tables("FAS_tGLHead").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("FAS_tGLHead").Columns
                With dColTbl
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
                dColTbl = Nothing
                ' A separate table whose name differs from FAS_tGLHead only in letter case; the
                ' Tables indexer returns an exact-case match before trying a case-insensitive one,
                ' so the two lookups stay distinct.
                dsFlds.Tables.Add("Fas_tGlHead")
                drowTbl = dsFlds.Tables("Fas_tGlHead").NewRow
                dsFlds.Tables("Fas_tGlHead").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("Fas_tGlHead").Columns
                With dColTbl
                      .Add("HasLwLvl", System.Type.GetType("System.String"))
                End With
                dColTbl = Nothing
                dsFlds.Tables.Add("FAS_tGLCatgMst")
                drowTbl = dsFlds.Tables("FAS_tGLCatgMst").NewRow
                dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("FAS_tGLCatgMst").Columns
                With dColTbl
                      .Add("CatgId", System.Type.GetType("System.String"))
                      .Add("CatgName", System.Type.GetType("System.String"))
                      .Add("BALCATGID", System.Type.GetType("System.String"))
                      .Add("BALCatgName", System.Type.GetType("System.String"))
                End With
                dColTbl = Nothing

                dsFlds.Tables.Add("TBLCONTROLDEF")
                drowTbl = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("TBLCONTROLDEF").Columns
                With dColTbl
                      .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                      .Add("URL", System.Type.GetType("System.String"))
                      .Add("DynTlBrChange", System.Type.GetType("System.String"))
                      .Add("DisableAll", System.Type.GetType("System.String"))
                End With
                dColTbl = Nothing
                ' TBLOMTASK gets its columns here, but its row values are filled only by
                ' ProcClearOMTaskDS and FnGetOMTaskGroup.
                dsFlds.Tables.Add("TBLOMTASK")
                drowTbl = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drowTbl)
                dColTbl = dsFlds.Tables("TBLOMTASK").Columns
                With dColTbl
                      .Add("CTLID", System.Type.GetType("System.String"))
                      .Add("ENABLE", System.Type.GetType("System.String"))
                      .Add("VISIBLE", System.Type.GetType("System.String"))
                      .Add("READONLY", System.Type.GetType("System.String"))
                      .Add("ROWHIDE", System.Type.GetType("System.String"))
                      .Add("CLEARCTL", System.Type.GetType("System.String"))
                      .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
                End With
                dColTbl = Nothing
            
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Copies the current control values into row 0 of each table, ready to be saved; it is the
    ''' reverse of FnRetriveFromDs and writes the same columns, table by table.
    ''' </summary>
    Public Function FnAssignToDataset() As Object
        Try
            
                ' Each table gets a blank row 0 first if it has none, for example after its rows
                ' were cleared, so the With block below always has a row to write.
                If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow : dsFlds.Tables("TBLCONTROL").Rows.Add(drowTbl)
                With dsFlds.Tables("TBLCONTROL").Rows(0)
                    .Item("GLHeadDet_TreeValue") = TREGLHeadDet.SelectedNode.ToString
                    .Item("GLHeadDet_TreeData") = TREGLHeadDet.XMLData
                    .Item("OprBrID") = HDNOprBrID.Value
                End With

                If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLHead").NewRow : dsFlds.Tables("FAS_tGLHead").Rows.Add(drowTbl)
                With dsFlds.Tables("FAS_tGLHead").Rows(0)
                    .Item("GLHeadId") = TXTGLHeadId.Text
                    .Item("HeadName") = TXTHeadName.Text
                    ' SelectedItem is Nothing when the list has no selection, which FnClearCtls
                    ' leaves after ClearSelection, so reading .Value then raises a
                    ' NullReferenceException.
                    .Item("HeadType") = CBOHeadType.SelectedItem.Value
                    .Item("HeadCatg") = CBOHeadCatg.SelectedItem.Value
                    .Item("DTopLvlHeadId") = DTXTTopLvlHeadId.Text
                    .Item("TopLvlHeadId") = TXTTopLvlHeadId.Text
                    ' Check box states go through FnRtnBlnValue and are stored in the String
                    ' column.
                    .Item("PostedHead") = FnRtnBlnValue(CHKPostedHead)
                    .Item("DirectPosting") = FnRtnBlnValue(CHKDirectPosting)
                    .Item("MultiCyId") = FnRtnBlnValue(CHKMultiCyId)
                    .Item("CyId") = CBOCyId.SelectedItem.Value
                End With

                If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("Fas_tGlHead").NewRow : dsFlds.Tables("Fas_tGlHead").Rows.Add(drowTbl)
                With dsFlds.Tables("Fas_tGlHead").Rows(0)
                    ' Only HasLwLvl lives in the differently cased table, so it is written
                    ' separately from the other head fields.
                    .Item("HasLwLvl") = FnRtnBlnValue(CHKHasLwLvl)
                End With

                If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLCatgMst").NewRow : dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drowTbl)
                With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                    .Item("CatgId") = TXTCatgId.Text
                    .Item("CatgName") = TXTCatgName.Text
                    .Item("BALCATGID") = TXTBALCATGID.Text
                    .Item("BALCatgName") = TXTBALCatgName.Text
                End With

                If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTbl)
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                    .Item("URL") = HDN_URL.Value
                    .Item("DynTlBrChange") = HdnDynTlBrChange.Value
                    .Item("DisableAll") = HDNDisableAll.Value
                End With

                ' No control values are copied into TBLOMTASK; the table only gets its row
                ' guaranteed before ProcClearOMTaskDS is handed the whole DataSet.
                If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drowTbl)
                'Set All Form Control value to dataset to save
                ProcClearOMTaskDS(dsFlds)
           
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Loads row 0 of each table onto the controls, the mirror of FnAssignToDataset. It also fills
    ''' the four record-status labels from FnRtnColValue before touching any table.
    ''' </summary>
    Public Function FnRetriveFromDs() As Object
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow : dsFlds.Tables("TBLCONTROL").Rows.Add(drowTbl)
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Each stored value is run through FnChkDBNull before the cast, so unset DBNull
                ' columns from FnInitDataset do not reach the controls as DBNull.
                TREGLHeadDet.SelectedNode = CType(FnChkDBNull(.Item("GLHeadDet_TreeValue"), "String"), String)
                TREGLHeadDet.XMLData = CType(FnChkDBNull(.Item("GLHeadDet_TreeData"), "String"), String)
                HDNOprBrID.Value = CType(FnChkDBNull(.Item("OprBrID"), "String"), String)
            End With

            If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLHead").NewRow : dsFlds.Tables("FAS_tGLHead").Rows.Add(drowTbl)
            With dsFlds.Tables("FAS_tGLHead").Rows(0)
                TXTGLHeadId.Text = CType(FnChkDBNull(.Item("GLHeadId"), "String"), String)
                TXTHeadName.Text = CType(FnChkDBNull(.Item("HeadName"), "String"), String)
                ' Clearing the selection first leaves only the matched item selected.
                CBOHeadType.ClearSelection()
                ' The stored value must equal an item's value; otherwise FindByValue returns
                ' Nothing and setting Selected raises a NullReferenceException.
                CBOHeadType.Items.FindByValue(CStr(FnChkDBNull(.Item("HeadType"), "String"))).Selected = True
                CBOHeadCatg.ClearSelection()
                CBOHeadCatg.Items.FindByValue(CStr(FnChkDBNull(.Item("HeadCatg"), "String"))).Selected = True
                DTXTTopLvlHeadId.Text = CType(FnChkDBNull(.Item("DTopLvlHeadId"), "String"), String)
                TXTTopLvlHeadId.Text = CType(FnChkDBNull(.Item("TopLvlHeadId"), "String"), String)
                ' FnSetBlnValue takes the stored text and applies it to the check box, the inverse
                ' of FnRtnBlnValue in FnAssignToDataset.
                FnSetBlnValue(CHKPostedHead, CType(FnChkDBNull(.Item("PostedHead"), "String"), String))
                FnSetBlnValue(CHKDirectPosting, CType(FnChkDBNull(.Item("DirectPosting"), "String"), String))
                FnSetBlnValue(CHKMultiCyId, CType(FnChkDBNull(.Item("MultiCyId"), "String"), String))
                CBOCyId.ClearSelection()
                CBOCyId.Items.FindByValue(CStr(FnChkDBNull(.Item("CyId"), "String"))).Selected = True

            End With

            If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("Fas_tGlHead").NewRow : dsFlds.Tables("Fas_tGlHead").Rows.Add(drowTbl)
            With dsFlds.Tables("Fas_tGlHead").Rows(0)
                FnSetBlnValue(CHKHasLwLvl, CType(FnChkDBNull(.Item("HasLwLvl"), "String"), String))

            End With


            If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLCatgMst").NewRow : dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drowTbl)
            With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                TXTCatgId.Text = CType(FnChkDBNull(.Item("CatgId"), "String"), String)
                TXTCatgName.Text = CType(FnChkDBNull(.Item("CatgName"), "String"), String)
                TXTBALCATGID.Text = CType(FnChkDBNull(.Item("BALCATGID"), "String"), String)
                TXTBALCatgName.Text = CType(FnChkDBNull(.Item("BALCatgName"), "String"), String)
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTbl)
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CType(FnChkDBNull(.Item("HDU_PK_ID"), "String"), String)
                HDN_URL.Value = CType(FnChkDBNull(.Item("URL"), "String"), String)
                HdnDynTlBrChange.Value = CType(FnChkDBNull(.Item("DynTlBrChange"), "String"), String)
                HDNDisableAll.Value = CType(FnChkDBNull(.Item("DisableAll"), "String"), String)
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drowTbl)
            ' TBLOMTASK is read through FnGetOMTaskGroup with the whole DataSet rather than column
            ' by column.
            FnGetOMTaskGroup(dsFlds)
            
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmCtls() As Object
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Resets only the non-key controls; TXTGLHeadId is left for FnClearKeyCtls, and the tree and
    ''' HDNOprBrID keep their values.
    ''' </summary>
    Public Function FnClearCtls() As Object
        Try
            TXTHeadName.Text = ""
            CBOHeadType.ClearSelection()
            CBOHeadCatg.ClearSelection()
            DTXTTopLvlHeadId.Text = ""
            TXTTopLvlHeadId.Text = ""
            ' CType(False, String) yields the text "False", which FnSetBlnValue receives in the
            ' same form as a stored flag.
            FnSetBlnValue(CHKPostedHead, CType(False, String))
            FnSetBlnValue(CHKDirectPosting, CType(False, String))
            FnSetBlnValue(CHKMultiCyId, CType(False, String))
            CBOCyId.ClearSelection()
            FnSetBlnValue(CHKHasLwLvl, CType(False, String))
            TXTCatgId.Text = ""
            TXTCatgName.Text = ""
            TXTBALCATGID.Text = ""
            TXTBALCatgName.Text = ""
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
            HDNDisableAll.Value = ""
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearParentFrmKeyCtls() As Object
        Try
        Catch
            Throw
        End Try
    End Function
    Public Function FnClearKeyCtls() As Object
        Try
            ' The head id is the only key text box, so clearing it alone empties the key input.
            TXTGLHeadId.Text = ""
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' In either page mode, focus goes to TXTHeadName only when it is enabled; a disabled box gets
    ''' no focus call at all.
    ''' </summary>
    Public Function FnFocusToFirstCtl() As Object
        Try
            If IsChildPage Then
                If Not TXTHeadName.Enabled Then
                Else
                    SetFocus("TXTHeadName")
                End If
            Else
                If Not TXTHeadName.Enabled Then
                Else
                    SetFocus("TXTHeadName")
                End If
            End If

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean) As Object
        Try
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Applies one flag to all non-key inputs. DTXTTopLvlHeadId is not toggled here, so its state
    ''' stays as it was.
    ''' </summary>
    Public Function FnEnableCtls(ByVal Enabled As Boolean) As Object
        Try
            TXTHeadName.Enabled = Enabled
            CBOHeadType.Enabled = Enabled
            CBOHeadCatg.Enabled = Enabled
            TXTTopLvlHeadId.Enabled = Enabled
            CHKPostedHead.Enabled = Enabled
            CHKDirectPosting.Enabled = Enabled
            CHKMultiCyId.Enabled = Enabled
            CBOCyId.Enabled = Enabled
            CHKHasLwLvl.Enabled = Enabled
            TXTCatgId.Enabled = Enabled
            TXTCatgName.Enabled = Enabled
            TXTBALCATGID.Enabled = Enabled
            TXTBALCatgName.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' The tree and the head id box form the key input, enabled in the opposite state to the
    ''' non-key controls by FnShowNonKeyFlds.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean) As Object
        Try
            TREGLHeadDet.Enabled = Enabled
            TXTGLHeadId.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean) As Object
        Try
            ' Disabled is the inverse of the Enabled argument, for example Enabled = True gives
            ' Disabled = False.
            TTFTXTGLHeadId.Disabled = Not (Enabled)
            ' The old class is removed before the new one is added, so the finder carries exactly
            ' one class value, "find" or "finddisabled", matching its state.
            TTFTXTGLHeadId.Attributes.Remove("Class")
            If Enabled Then TTFTXTGLHeadId.Attributes.Add("Class", "find") Else TTFTXTGLHeadId.Attributes.Add("Class", "finddisabled")
        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean) As Object
        Try

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as FnEnableSubKeyCtls, applied to the three finder controls beside the non-key
    ''' fields TopLvlHeadId, CatgId and BALCATGID.
    ''' </summary>
    Public Function FnEnableSubCtls(ByVal Enabled As Boolean) As Object
        Try
            TTFTXTTopLvlHeadId.Disabled = Not (Enabled)
            TTFTXTCatgId.Disabled = Not (Enabled)
            TTFTXTBALCATGID.Disabled = Not (Enabled)
            TTFTXTTopLvlHeadId.Attributes.Remove("Class")
            TTFTXTCatgId.Attributes.Remove("Class")
            TTFTXTBALCATGID.Attributes.Remove("Class")
            If Enabled Then TTFTXTTopLvlHeadId.Attributes.Add("Class", "find") Else TTFTXTTopLvlHeadId.Attributes.Add("Class", "finddisabled")
            If Enabled Then TTFTXTCatgId.Attributes.Add("Class", "find") Else TTFTXTCatgId.Attributes.Add("Class", "finddisabled")
            If Enabled Then TTFTXTBALCATGID.Attributes.Add("Class", "find") Else TTFTXTBALCATGID.Attributes.Add("Class", "finddisabled")
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Acts only when SetXml is True, and then copies the CtlName column of row 0 in TableName into
    ''' Hdnxml; with False nothing happens.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean) As Object
        Try
            ' A DBNull value, such as a column never assigned since FnInitDataset, makes this
            ' conversion throw an InvalidCastException, which is rethrown to the caller.
            If SetXml Then Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0).Item(CtlName), String)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Blanks row 0 of every table with empty strings rather than DBNull, keeping the rows in place
    ''' so later reads and writes still find them.
    ''' </summary>
    Public Function FnClearDataset() As Object
        Try
             If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow : dsFlds.Tables("TBLCONTROL").Rows.Add(drowTbl)
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' GLHeadDet_TreeData is not blanked, so the tree XML stays in the DataSet while
                ' the selected node value is cleared.
                .Item("GLHeadDet_TreeValue") = ""
                .Item("OprBrID") = ""
            End With

            If dsFlds.Tables("FAS_tGLHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLHead").NewRow : dsFlds.Tables("FAS_tGLHead").Rows.Add(drowTbl)
            With dsFlds.Tables("FAS_tGLHead").Rows(0)
                .Item("GLHeadId") = ""
                .Item("HeadName") = ""
                .Item("HeadType") = ""
                .Item("HeadCatg") = ""
                .Item("DTopLvlHeadId") = ""
                .Item("TopLvlHeadId") = ""
                .Item("PostedHead") = ""
                .Item("DirectPosting") = ""
                .Item("MultiCyId") = ""
                .Item("CyId") = ""
            End With

            If dsFlds.Tables("Fas_tGlHead").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("Fas_tGlHead").NewRow : dsFlds.Tables("Fas_tGlHead").Rows.Add(drowTbl)
            With dsFlds.Tables("Fas_tGlHead").Rows(0)
                .Item("HasLwLvl") = ""

            End With

            If dsFlds.Tables("FAS_tGLCatgMst").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("FAS_tGLCatgMst").NewRow : dsFlds.Tables("FAS_tGLCatgMst").Rows.Add(drowTbl)
            With dsFlds.Tables("FAS_tGLCatgMst").Rows(0)
                .Item("CatgId") = ""
                .Item("CatgName") = ""
                .Item("BALCATGID") = ""
                .Item("BALCatgName") = ""
            End With

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow : dsFlds.Tables("TBLCONTROLDEF").Rows.Add(drowTbl)
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
                .Item("DisableAll") = ""
            End With

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then Dim drowTbl As DataRow = dsFlds.Tables("TBLOMTASK").NewRow : dsFlds.Tables("TBLOMTASK").Rows.Add(drowTbl)
            ' TBLOMTASK values are reset through ProcClearOMTaskDS, as FnAssignToDataset also
            ' does, rather than column by column.
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Switches the form between key entry and non-key entry: whatever ShwNonKeyflds enables for
    ''' non-key controls, the opposite state is applied to the key controls.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        Try
            ' On a child page, every parent-frame group is disabled regardless of the argument;
            ' otherwise the parent groups follow the same split as this page's own controls.
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            ' Example: with ShwNonKeyflds = True, FnEnableCtls and FnEnableSubCtls get True, while
            ' FnEnableKeyCtls and FnEnableSubKeyCtls get False, so the tree, head id and its
            ' finder lock while TXTHeadName opens.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' With IsSetFocus left at its default True, focus follows the side just enabled:
            ' FnFocusToFirstCtl for non-key entry, FnFocusToFirstKCtl for key entry.
            If IsSetFocus Then
                If ShwNonKeyflds Then
                    FnFocusToFirstCtl()
                Else
                    FnFocusToFirstKCtl()
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
