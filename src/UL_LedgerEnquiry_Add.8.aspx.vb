Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW
Imports WELNONOFRW.FieldValidation
Imports WELNONOFRW.CommonFunctions
Imports WELNONO.FAS
Imports WELNONOFRW.Constants
Imports WELNONO.FAS.OM

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page

    '-------------------------------------------------------------------------------------------
    'Public Variables
    '-------------------------------------------------------------------------------------------
    '-- To hold the User Error Message String which has been retrieved from the User Errors XML file.
    '-- To hold the variable which specifies the override permission for the Exceptions that may occur while saving a record into the DB.
    '-- To hold the Return Error Message String which will be returned from the Component.
    '-- To hold the Detail Corresponding Screen Name XML Schema.
    '-- To avoid multiple calls to the CommonFunctions Dataset (for the Data Fields Properties) this variable is used.
    '-- To create the XML Structure.
    '-- To maintain the Table name, Column name and its corresponding value in a Collection object.
    '-- Operational Manager Component object to set and retrieve the values from the Application

    '-------------------------------------------------------------------------------------------
    'Page Controls
    '-------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Builds the empty dataset that every other method fills and reads. Each table gets exactly
    ''' one row, and the other methods always work on Rows(0). The function returns Nothing, so
    ''' callers must not use its result.
    ''' </summary>
    Public Function FnInitDataset() As Object
        '----------------------------------------------------------------------------
        ' To Initialize the Dataset, Create and Add the Tables in to the Dataset
        '----------------------------------------------------------------------------
        Try
            '--Create Data Set
            dsFlds = New DataSet
            ' This name is carried by the dataset that is turned into the XML message sent to the
            ' component.
            dsFlds.DataSetName = "DETAIL"

            '-- Create Table Structure with Table Name for Control Table
            dsFlds.Tables.Add("TBLCONTROL")
            '-- Create only one row in the Control Table, this row object is used For assigning values to row(s) and 
            '   adding the Row to the rows collection.
            Dim rowControl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
            ' The row is added before its columns exist. Columns added afterwards give this row
            ' DBNull, which is why the retrieve code passes every value through FnChkDBNull.
            dsFlds.Tables("TBLCONTROL").Rows.Add(rowControl)
            Dim dcColumns As System.Data.DataColumnCollection ' Used to access the table
            '-- To Access the Table columns Object.
            dcColumns = dsFlds.Tables("TBLCONTROL").Columns

            '-- Add fields For the DataTypes
            With dcColumns
                ' The single option value taken from CBOOption. It is stored as a string, like
                ' every other column in this dataset.
                .Add("Option", System.Type.GetType("System.String"))
            End With


            '-- Create Table Structure with Table Name for FAS_tYearTrans
            dsFlds.Tables.Add("FAS_tYearTrans")
            '-- Create only one row in the FAS_tYearTrans, this row object is used For assigning values to row(s) and 
            '   adding the Row to the rows collection.
            Dim rowFAS_tYearTrans As DataRow = dsFlds.Tables("FAS_tYearTrans").NewRow
            dsFlds.Tables("FAS_tYearTrans").Rows.Add(rowFAS_tYearTrans)
            '-- To Access the Table columns Object.
            dcColumns = dsFlds.Tables("FAS_tYearTrans").Columns

            '-- Add fields For the DataTypes
            With dcColumns

                ' Each plain column has a D-prefixed partner. The two are always written, read and
                ' cleared together, from a DTXT box and a TXT box of the same name.
                .Add("DBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("DOprtngBrID", System.Type.GetType("System.String"))
                .Add("OprtngBrID", System.Type.GetType("System.String"))
                .Add("DPrdID", System.Type.GetType("System.String"))
                .Add("PrdID", System.Type.GetType("System.String"))
                .Add("DGLHeadID", System.Type.GetType("System.String"))
                .Add("GLHeadID", System.Type.GetType("System.String"))
                .Add("DAcctID", System.Type.GetType("System.String"))
                .Add("AcctID", System.Type.GetType("System.String"))
                ' Both dates are held as the date control's raw text, not as Date values, so no
                ' parsing happens on this page.
                .Add("ValDt", System.Type.GetType("System.String"))
                .Add("AvalDt", System.Type.GetType("System.String"))
            End With
            ' Holds hidden-field values that are not user entry. They make a round trip through
            ' the component like the entry fields do.
            dsFlds.Tables.Add("TBLCONTROLDEF")
            Dim rowNonCtlFields As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(rowNonCtlFields)
            '-- To Access the Table columns Object.
            dcColumns = dsFlds.Tables("TBLCONTROLDEF").Columns
            With dcColumns
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
            End With

            ' One row of control-task flags. It is emptied before each send and read back after
            ' each return.
            dsFlds.Tables.Add("TBLOMTASK")
            'Create Only One Row in Dataset. This row object is used 
            'for Assigning Values to Row(s) and Adding to Rows Collection.
            Dim rowOMT As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(rowOMT)
            'To Access the Table Structure's Columns.
            dcColumns = dsFlds.Tables("TBLOMTASK").Columns
            'Add Field's & Relative Data Types Information.
            With dcColumns
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With
        Catch
            ' A bare Throw rethrows with the original stack trace. Every method here uses it, so
            ' errors reach the caller unchanged.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Copies the controls into Rows(0) of each table. Missing rows are re-created first, so this
    ''' also works after a table has been emptied. Call it before serialising, or stale values are
    ''' sent.
    ''' </summary>
    Public Function FnAssignToDataset() As Object
        '---------------------------------------------------------------------------
        ' To assign or add values to the dataset for sending values to the Component
        '---------------------------------------------------------------------------
        Try
            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                ' The guard keeps the Rows(0) access below from throwing IndexOutOfRange on an
                ' empty table.
                Dim rowControl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(rowControl)
            End If
            '--To set the row object with the newly added row from the rows collection.
            Dim rwControl As DataRow = dsFlds.Tables("TBLCONTROL").Rows(0)

            '-- Assign Fields to Dataset
            rwControl("Option") = CBOOption.SelectedItem.Value

            rwControl = Nothing

            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("FAS_tYearTrans").Rows.Count <= 0 Then
                Dim rowKeyFields As DataRow = dsFlds.Tables("FAS_tYearTrans").NewRow
                dsFlds.Tables("FAS_tYearTrans").Rows.Add(rowKeyFields)
            End If

            '--To set the row object with the newly added row from the rows collection.
            Dim rowKey As DataRow = dsFlds.Tables("FAS_tYearTrans").Rows(0)

            '-- Assign Fields to Dataset
            rowKey("DBrID") = DTXTBrID.Text
            ' The cast requires TTtext to be a TextBox. Otherwise it throws InvalidCastException
            ' at run time, and the same applies to every TXT cast below.
            rowKey("BrID") = TXTBrID.Text


            rowKey("DOprtngBrID") = DTXTOprtngBrID.Text
            rowKey("OprtngBrID") = TXTOprtngBrID.Text

            rowKey("DPrdID") = DTXTPrdID.Text
            rowKey("PrdID") = TXTPrdID.Text


            rowKey("DGLHeadID") = DTXTGLHeadID.Text
            rowKey("GLHeadID") = TXTGLHeadID.Text


            rowKey("DAcctID") = DTXTAcctID.Text
            rowKey("AcctID") = TXTAcctID.Text



            rowKey("ValDt") = TTDValDt.Text
            rowKey("AvalDt") = TTDAvalDt.Text
            rowKey = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim rowNonCtlFields As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(rowNonCtlFields)
            End If
            Dim rwNonCtlFields As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            rwNonCtlFields("HDU_PK_ID") = HDN_HDU_PK_ID.Value
            rwNonCtlFields("URL") = HDN_URL.Value
            rwNonCtlFields("DynTlBrChange") = HdnDynTlBrChange.Value
            rwNonCtlFields = Nothing

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim rowOMT As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(rowOMT)
            End If
            ' The task row must exist before it is cleared. This is why the guard above comes
            ' first.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Does the reverse of FnAssignToDataset, after a component call has refilled dsFlds. The audit
    ''' cells are filled first, from column values outside the three tables handled below.
    ''' </summary>
    Public Function FnRetriveFromDs() As Object
        '----------------------------------------------------------------------
        ' To Retrieve values from the Dataset and assign to HTML controls
        '-----------------------------------------------------------------------
        Try

            '-- Retrieve the Audit Information to the HTML Controls
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            ' The audit fields come from the same FnRtnColValue lookup used for evTaskName.
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim rowControl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(rowControl)
            End If
            '--To set the row object with the newly added row from the rows collection.
            Dim rwControl As DataRow = dsFlds.Tables("TBLCONTROL").Rows(0)

            '-- Assign Fields to Dataset
            CBOOption.ClearSelection()
            ' ClearSelection must come first, because a DropDownList throws if more than one item
            ' is marked Selected. If no item has the returned value, FindByValue gives Nothing and
            ' setting Selected throws NullReferenceException.
            CBOOption.Items.FindByValue(CStr(FnChkDBNull(rwControl("Option"), "String"))).Selected = True

            rwControl = Nothing

            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("FAS_tYearTrans").Rows.Count <= 0 Then
                Dim rowKeyFields As DataRow = dsFlds.Tables("FAS_tYearTrans").NewRow
                dsFlds.Tables("FAS_tYearTrans").Rows.Add(rowKeyFields)
            End If

            '--To set the row object With the newly added row from the rows collection.
            Dim rowKey As DataRow = dsFlds.Tables("FAS_tYearTrans").Rows(0)

            '-- Assign Fields to Dataset
            DTXTBrID.Text = CStr(FnChkDBNull(rowKey("DBrID"), "String"))
            ' FnChkDBNull turns the DBNull left in never-written columns into a string, so CStr
            ' does not fail.
            TXTBrID.Text = CStr(FnChkDBNull(rowKey("BrID"), "String"))
            DTXTOprtngBrID.Text = CStr(FnChkDBNull(rowKey("DOprtngBrID"), "String"))
            TXTOprtngBrID.Text = CStr(FnChkDBNull(rowKey("OprtngBrID"), "String"))
            DTXTPrdID.Text = CStr(FnChkDBNull(rowKey("DPrdID"), "String"))
            TXTPrdID.Text = CStr(FnChkDBNull(rowKey("PrdID"), "String"))
            DTXTGLHeadID.Text = CStr(FnChkDBNull(rowKey("DGLHeadID"), "String"))
            TXTGLHeadID.Text = CStr(FnChkDBNull(rowKey("GLHeadID"), "String"))
            DTXTAcctID.Text = CStr(FnChkDBNull(rowKey("DAcctID"), "String"))
            TXTAcctID.Text = CStr(FnChkDBNull(rowKey("AcctID"), "String"))
            TTDValDt.Text = CStr(FnChkDBNull(rowKey("ValDt"), "String"))
            TTDAvalDt.Text = CStr(FnChkDBNull(rowKey("AvalDt"), "String"))
            rowKey = Nothing

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim rowTable As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(rowTable)
            End If
            Dim rwNonCtlFields As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = CStr(FnChkDBNull(rwNonCtlFields("HDU_PK_ID"), "String"))
            HDN_URL.Value = CStr(FnChkDBNull(rwNonCtlFields("URL"), "String"))
            HdnDynTlBrChange.Value = CStr(FnChkDBNull(rwNonCtlFields("DynTlBrChange"), "String"))
            rwNonCtlFields = Nothing

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim rowOMT As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(rowOMT)
            End If
            ' The task flags are read only after all values have been placed in the controls.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' This empty Try only rethrows. It keeps the same shape as the other parent-form hooks that
    ''' FnShowNonKeyFlds calls.
    ''' </summary>
    Public Function FnClearParentFrmCtls() As Object
        '--------------------------------------------------------------------------------------------------------------------
        ' To Clear the HTML Input control values in the Parent Form Page which are exist only in this Child Form Page.
        '--------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Clears only the hidden fields. The key entry controls are cleared by FnClearKeyCtls, so a
    ''' full reset needs both calls.
    ''' </summary>
    Public Function FnClearCtls() As Object
        '-------------------------------------------------------------------------------------------
        ' To Clear the HTML Input controls
        '-------------------------------------------------------------------------------------------
        Try
            ' HTML Input Controls


            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""

        Catch
            Throw
        End Try

    End Function

    Public Function FnClearParentFrmKeyCtls() As Object
        '----------------------------------------------------------------------------------------------------------------------
        ' To Clear the HTML Input Key controls in the Parent Form Page which are exist only in this Child Form Page.
        '----------------------------------------------------------------------------------------------------------------------
        Try


        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' After ClearSelection, a DropDownList that has items reports its first item as selected. A
    ''' later FnAssignToDataset therefore sends the first option, not an empty value.
    ''' </summary>
    Public Function FnClearKeyCtls() As Object
        '-----------------------------------------------------------------------------------------------------
        ' To Clear the HTML Input Key controls
        '-----------------------------------------------------------------------------------------------------
        Try

            ' HTML Input Controls
            CBOOption.ClearSelection()

            DTXTBrID.Text = ""
            TXTBrID.Text = ""


            DTXTOprtngBrID.Text = ""
            TXTOprtngBrID.Text = ""

            DTXTPrdID.Text = ""
            TXTPrdID.Text = ""

            DTXTGLHeadID.Text = ""
            TXTGLHeadID.Text = ""

            DTXTAcctID.Text = ""
            TXTAcctID.Text = ""

            TTDValDt.Text = ""
            TTDAvalDt.Text = ""

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Neither branch sets focus, so a call with non-key fields shown leaves focus where it was.
    ''' </summary>
    Public Function FnFocusToFirstCtl() As Object
        '-------------------------------------------------------------------------------------------
        ' To Focus to the First Control in the Form 
        '-------------------------------------------------------------------------------------------
        Try
            If IsChildPage Then

            Else

            End If

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean) As Object
        '--------------------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the HTML Input control values in the Parent Form Page which are exist only in this Child Form Page.
        '--------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableCtls(ByVal Enabled As Boolean) As Object
        '---------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the Controls
        '---------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean) As Object
        '--------------------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the Button Controls in the Parent Form Page which are exist only in this Child Form Page.
        '--------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean) As Object
        '-------------------------------------------------------------------------------------------
        ' To Enable or Disable the Button Controls
        '-------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean) As Object
        '----------------------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the HTML Input Key controls in the Parent Form Page which are exist only in this Child Form 
        ' Page.
        '----------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Key entry controls are enabled only while non-key fields are hidden. FnShowNonKeyFlds passes
    ''' the inverse flag here.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean) As Object
        '-------------------------------------------------------------------------------------------
        ' To Enable or Disable the Key Controls
        '-------------------------------------------------------------------------------------------
        Try
            ' HTML Input Controls

            CBOOption.Enabled = Enabled

            TXTBrID.Enabled = Enabled
            TXTOprtngBrID.Enabled = Enabled
            TXTPrdID.Enabled = Enabled
            TXTGLHeadID.Enabled = Enabled
            TXTAcctID.Enabled = Enabled
            TTDValDt.Enabled = Enabled
            TTDAvalDt.Enabled = Enabled

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean) As Object
        '--------------------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the HTML Input Sub Key Controls in the Parent Form Page which are exist only in this Child 
        ' Form Page.
        '--------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean) As Object
        '----------------------------------------------------------------------------------------------------
        ' To Enable or Disable the Sub Key Controls
        '----------------------------------------------------------------------------------------------------
        Try


            ' These HTML buttons use Disabled, which is the inverse of Enabled, so the flag is
            ' negated.
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTOprtngBrID.Disabled = Not Enabled
            TTFTXTPrdID.Disabled = Not Enabled
            TTFTXTGLHeadID.Disabled = Not Enabled
            TTFTXTAcctID.Disabled = Not Enabled

            ' The class is removed first, so each button ends up with exactly one of find or
            ' finddisabled.
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTOprtngBrID.Attributes.Remove("Class")
            TTFTXTPrdID.Attributes.Remove("Class")
            TTFTXTGLHeadID.Attributes.Remove("Class")
            TTFTXTAcctID.Attributes.Remove("Class")

            If Enabled Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTOprtngBrID.Attributes.Add("Class", "find")
                TTFTXTPrdID.Attributes.Add("Class", "find")
                TTFTXTGLHeadID.Attributes.Add("Class", "find")
                TTFTXTAcctID.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTOprtngBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTPrdID.Attributes.Add("Class", "finddisabled")
                TTFTXTGLHeadID.Attributes.Add("Class", "finddisabled")
                TTFTXTAcctID.Attributes.Add("Class", "finddisabled")
            End If

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean) As Object
        '--------------------------------------------------------------------------------------------------------------------
        ' To Enable or Disable the HTML Input Sub Controls in the Parent Form Page which are exist only in this Child Form 
        ' Page.
        '--------------------------------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean) As Object
        '-------------------------------------------------------------------------------------------
        ' To Enable or Disable the Sub Controls
        '-------------------------------------------------------------------------------------------
        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Copies one dataset cell into Hdnxml, and only when SetXml is True. A False flag does
    ''' nothing. The row and column must exist, and a DBNull cell makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean) As Object
        Try
            If SetXml Then
                '-- Set the Control Value to the XML Format to Get the XML Details for Adding Row(s).
                Hdnxml.Value = CType(dsFlds.Tables(TableName).Rows(0)(CtlName), String)
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Resets the dataset values without dropping tables or rows. Every column gets an empty string
    ''' rather than DBNull, and the task row is cleared the same way FnAssignToDataset clears it.
    ''' </summary>
    Public Function FnClearDataset() As Object
        '-------------------------------------------------------------------------------------------
        ' To Clear the Dataset
        '-------------------------------------------------------------------------------------------
        Try

            ' Clear the CommonFunctions Dataset.

            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                Dim rowControl As DataRow = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(rowControl)
            End If
            '--To set the row object with the newly added row from the rows collection.
            Dim rwControl As DataRow = dsFlds.Tables("TBLCONTROL").Rows(0)

            '-- Assign Fields to Dataset
            rwControl("Option") = ""

            rwControl = Nothing


            'If No rows added previously. Create One New Row.
            If dsFlds.Tables("FAS_tYearTrans").Rows.Count <= 0 Then
                Dim rowKeyFields As DataRow = dsFlds.Tables("FAS_tYearTrans").NewRow
                dsFlds.Tables("FAS_tYearTrans").Rows.Add(rowKeyFields)
            End If
            '--To set the row object with the newly added row from the rows collection.
            Dim rowKey As DataRow = dsFlds.Tables("FAS_tYearTrans").Rows(0)

            '-- Assign Fields to Dataset


            rowKey("DBrID") = ""
            rowKey("BrID") = ""

            rowKey("DOprtngBrID") = ""
            rowKey("OprtngBrID") = ""
            rowKey("DPrdID") = ""
            rowKey("PrdID") = ""
            rowKey("DGLHeadID") = ""
            rowKey("GLHeadID") = ""
            rowKey("DAcctID") = ""
            rowKey("AcctID") = ""


            rowKey("ValDt") = ""
            rowKey("AvalDt") = ""
            rowKey = Nothing
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                Dim rowTable As DataRow = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(rowTable)
            End If
            Dim rwNonCtlFields As DataRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            rwNonCtlFields("HDU_PK_ID") = ""
            rwNonCtlFields("URL") = ""
            rwNonCtlFields("DynTlBrChange") = ""
            rwNonCtlFields = Nothing

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                Dim rowOMT As DataRow = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(rowOMT)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Puts the page in key-entry mode when ShwNonKeyflds is False, or detail mode when it is True.
    ''' Key and sub-key controls always get the opposite flag of the other controls.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True) As Object
        '-----------------------------------------------------------------------------------------------------------------------
        ' Shows/Hides Fields based on Shw Flag Value
        '-----------------------------------------------------------------------------------------------------------------------
        Try

            '-- Functions In the Parent Form Page which are exist in this Child Form Page
            If IsChildPage Then
                ' On a child page, the parent form's controls are all disabled whichever mode is
                ' asked for.
                FnEnableParentFrmCtls(False)

                FnEnableParentFrmSubCtls(False)

                FnEnableParentFrmKeyCtls(False)

                FnEnableParentFrmSubKeyCtls(False)
            Else
                FnEnableParentFrmCtls(ShwNonKeyflds)

                '-- Common Controls Display
                FnEnableParentFrmSubCtls(ShwNonKeyflds)

                '-- Common Key Fields Display
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)

                '-- Common Key Fields Display
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)

            End If
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))

            ' With IsSetFocus False, the enable states change but focus stays where it was.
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

    ''' <summary>
    ''' Both branches do the same thing. Focus is set only when CBOOption is enabled, because a
    ''' browser cannot focus a disabled control.
    ''' </summary>
    Public Function FnFocusToFirstKCtl() As Object
        '-------------------------------------------------------------------------------------------
        ' To Focus to the First Control in the Form 
        '-------------------------------------------------------------------------------------------
        Try
            If IsChildPage Then
                If CBOOption.Enabled = True Then
                    SetFocus("CBOOption")
                End If
            Else
                If CBOOption.Enabled = True Then
                    SetFocus("CBOOption")
                End If
            End If
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' The order matters. Controls go into the dataset, the timestamp is stamped, and the whole
    ''' dataset is sent. The reply then overwrites dsFlds, and only after that are the tasks run,
    ''' since FnExecuteTask reads evTaskName from the reply.
    ''' </summary>
    Public Function FnExecuteValues() As Object
        '----------------------------------------------------------------------------------------------------------
        ' To Execute the Component Function
        ' To Convert the DataSet into an XML Message
        ' To Pass the XML Message, XMLSchema of the Detailscreen(if any), User Errors XML Message to the Component 
        ' and to get the Return XML Message and Return Error Message
        ' To Convert the Returned XML Message into a DataSet
        '-----------------------------------------------------------------------------------------------------------
        Try
            '-- To Assign Values to the Dataset from the HTML Controls
            Call FnAssignToDataset()

            'Change Columns Values
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            '-- Calls the Component Method 'FnSetToDB' which returns Return XML Message and Error Message
            Dim StrRtnMsg() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            ' StrRtnMsg must have at least two elements. Index 1 is the reply XML parsed back into
            ' dsFlds, and index 0 is returned to the caller.
            objXmlMsg.FuncGetXMLString(StrRtnMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnExecuteValues = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Goes through the same FnSetToDB call and reply handling as FnExecuteValues.
    ''' </summary>
    Public Function FnPrintValues() As Object
        '----------------------------------------------------------------------------------------------------------
        ' To Execute the Component Function
        ' To Convert the DataSet into an XML Message
        ' To Pass the XML Message, XMLSchema of the Detailscreen(if any), User Errors XML Message to the Component 
        ' and to get the Return XML Message and Return Error Message
        ' To Convert the Returned XML Message into a DataSet
        '-----------------------------------------------------------------------------------------------------------
        Try

            '-- To Assign Values to the Dataset from the HTML Controls
            Call FnAssignToDataset()
            'Change Columns Values
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            '-- Calls the Component Method 'FnSetToDB' which returns Return XML Message and Error Message
            Dim StrRtnMsg() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrRtnMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)


            FnPrintValues = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Like FnExecuteValues, but it calls FnCallFrmUIEvent and passes the control and event names
    ''' so the component can react to that event.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        '----------------------------------------------------------------------------------------------------
        ' To Execute the Component Function
        ' To Convert the DataSet into an XML Message
        ' To Pass the XML Message, Control Name and Event Name to the Component and to get the Return
        ' XML Message and Return Error Message
        ' To Convert the Returned XML Message into a DataSet
        '----------------------------------------------------------------------------------------------------
        Dim StrRtnMsg() As String
        Try
            '-- Assign Values to the Dataset from the HTML Controls
            FnAssignToDataset()
            'Change Columns Values
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            '-- Calls the Component Method 'FnCallFrmUIEvent' which returns Return XML Message and Error Message
            StrRtnMsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)

            objXmlMsg.FuncGetXMLString(StrRtnMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)


            FnUIEventRtnFuncs = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other component calls, this one does not call FnAssignToDataset. It sends the
    ''' dataset as it already stands, without reading the controls.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        '------------------------------------------------------------------------------------
        ' To Execute the Component Function
        ' To Convert the DataSet into an XML Message
        ' To Pass the XML Message, XMLSchema of the Detailscreen(if any), User Errors XML Message to the Component 
        ' and to get the Return XML Message and Return Error Message
        ' To Convert the Returned XML Message into a DataSet
        '-------------------------------------------------------------------------------------
        Dim StrRtnMsg() As String
        Try
            'Change Columns Values
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            '-- Calls the Component Method 'FnInitPage' which returns Return XML Message and Error Message
            StrRtnMsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            '-- Assign Values to the TextBoxes
            objXmlMsg.FuncGetXMLString(StrRtnMsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)

            FnPageInitFuncs = StrRtnMsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Splits a "|" separated task list. With a function name it returns one JavaScript call per
    ''' task. For example, "A|B" with "FnExecuteTasks" gives
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty name, it runs each task on the
    ''' server and returns Nothing.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Dim StrTaskSplit() As String
        Dim StrTaskValue As String
        Dim ArrayUpper As Integer
        Try
            ' Split returns one empty element for an empty string, so callers test for "" before
            ' calling.
            StrTaskSplit = Split(Value, "|")
            ArrayUpper = StrTaskSplit.Length - 1
            For index As Integer = 0 To ArrayUpper
                If FnName <> "" Then
                    ' Task names are placed inside single quotes as they are, so any quote in a
                    ' name ends up in the generated script.
                    StrTaskValue = StrTaskValue + FnName + "('" + StrTaskSplit(index) + "');"
                Else
                    FnExeCuteServerTasks(StrTaskSplit(index))
                End If
            Next
            Return StrTaskValue
        Catch
            Throw
        End Try

    End Function
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim StrTask As String
        Try
            ' Kept in ViewState so the task list is still there on the next postback.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' A Nothing value compares equal to "" in VB, so a missing task name also skips this
            ' block.
            If ViewState("ScrTaskName") <> "" Then
                StrTask = "<SCRIPT language='javascript'>" + FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "FnExecuteTasks") + "</SCRIPT>"
                If Not IsFromPB Then
                    ' Startup scripts are registered once per key per request. Separate keys let a
                    ' postback-time call and a normal call each register their script.
                    RegisterStartupScript("ExecuteTask", StrTask)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrTask)
                End If
                ' The client script is only registered here, and it runs in the browser later. The
                ' same tasks then run on the server right away, in list order.
                FnSplitTaskGrp(CType(ViewState("ScrTaskName"), String), "")
                ' Storing the entity collection comes last, after the server tasks have had their
                ' chance to change values.
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
