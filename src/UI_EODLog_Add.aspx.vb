Imports System.Xml
Imports System.Web
Imports System.Web.Services
Imports TTControl
Imports TTControl.FRW
Imports WELNONOFRW

Namespace WELNONO
Partial Public Class UL_EODLog_Add
    Inherits System.Web.UI.Page
#Region " Variables "

    'Declare variables for storing Seperator, Detail row level Storage Variables, XML schema for Detail rows
    'Declare Private object instance for Error message level

    Private StrDetXmlSchema As String
    'Declare Private object instance for TBA XmlMessage Class
    Private dsFlds As DataSet
    'Declare Private Detail level collection object
    Private ColnEntVar() As Collection
    'Declare Private object instance for Detail Manager

    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell
    ''' <summary>
    ''' Hidden field carrying the record key between postbacks; it is saved in TBLCONTROLDEF and
    ''' blanked by FnClearCtls.
    ''' </summary>
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents TTFTXTBrId As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CBOExecTime As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents TXTBrId As Global.TTtext.FRW.TTtext
    Protected WithEvents TTDBusnsDt As Global.TTDateWeb.TTControl.TTDateWeb

#End Region

#Region "FILTER AND CHILD PAGE VALUE GET"
    'Can be used as templates for write these functions to DB classes
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim KeyVals() As String = Split(KeyWords, StrSeperator)
            Dim Count As Integer = KeyVals.Length - 1
            Dim i As Integer
            ' Positions 3 to 5 of the key string carry branch, execution time and business date; a
            ' shorter string leaves those fields untouched.
            For i = 3 To Count
                'Edit this if a key field need to catch from other page
                Select Case i
                    Case 3
                        TXTBrId.Text = KeyVals(3).ToString()
                    Case 4
                        CBOExecTime.ClearSelection()
                        If Not IsNothing(CBOExecTime.Items.FindByValue(KeyVals(4).ToString())) Then CBOExecTime.Items.FindByValue(KeyVals(4).ToString()).Selected = True
                    Case 5
                        TTDBusnsDt.Text = KeyVals(5).ToString()
                End Select
            Next
            If KeyVals.Length > 2 Then
                Select Case KeyVals(2)
                    ' Mode "C" in the key string is stored as is, but the toolbar is set to "M";
                    ' an empty mode becomes "Z".
                    Case "C" 'Used to set a Toolbar mode in Child page, Parent to child0.
                        ToolTxt.Value = KeyVals(2)
                        FnToolbarActions("M", True)
                    Case "" 'Used to set a Toolbar mode in Child page, Parent to child0.
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = KeyVals(2)
                        'Used to set a Toolbar mode in Child page, Parent to child when parent already saved
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnAsgnSessionVar()
        Try
            ' An empty string in ViewState also compares equal to Nothing, so it falls through to
            ' the dataset's evOprtnTag value.
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                ' Only the first character of the operation tag is kept, and "G" is passed on to
                ' the next page as "N".
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            ' The restored mode is written back to evOprtnTag before controls are copied, so the
            ' next send carries the parent's action.
            FnChangeColValues("evOprtnTag", ToolTxt.Value(), False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    Public Function FnSaveValues() As Object
        Try
            ' Every round trip follows one order: copy controls into dsFlds, stamp evDateTime,
            ' serialise and send, read the reply back into ColnEntVar and dsFlds, then run tasks;
            ' FnExecuteTask reads evTaskName from the reply, so it must come last.
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            ' Element 1 of the reply is the XML that refills ColnEntVar and dsFlds; element 0 is
            ' what this function returns.
            StrRetData = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            StrRetData = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            StrRetData = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            StrRetData = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            StrRetData = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            'get the Current date and Time
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrRetData() As String
            StrRetData = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrRetData(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Public Function FnInitDataset()
        Try
            'Dataset build : Create Dataset, Tables and Column names as per Underlying Database Table's fields names
            'If more than one Table exists, then call this template for each table

            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            Dim objRow As DataRow
            Dim objCol As DataColumnCollection

            ' Each table gets its single row before its columns are added; the row then holds
            ' DBNull in every column until filled, and all readers use Rows(0) only.
            dsFlds.Tables.Add("FAS_tTaskBrLink")
            objRow = dsFlds.Tables("FAS_tTaskBrLink").NewRow()
            dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(objRow)

            objCol = dsFlds.Tables("FAS_tTaskBrLink").Columns

            With objCol
                .Add("BrId", System.Type.GetType("System.String"))
                .Add("ExecTime", System.Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROL")
            objRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(objRow)

            objCol = dsFlds.Tables("TBLCONTROL").Columns

            With objCol
                .Add("BusnsDt", System.Type.GetType("System.String"))
                .Add("FailedTsk_GrdXml", System.Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLCONTROLDEF")
            objRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(objRow)

            objCol = dsFlds.Tables("TBLCONTROLDEF").Columns

            With objCol
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
            End With

            dsFlds.Tables.Add("TBLOMTASK")
            objRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(objRow)

            objCol = dsFlds.Tables("TBLOMTASK").Columns

            ' TBLOMTASK holds control state flags that ProcClearOMTaskDS resets and
            ' FnGetOMTaskGroup reads.
            With objCol
                .Add("CTLID", System.Type.GetType("System.String"))
                .Add("ENABLE", System.Type.GetType("System.String"))
                .Add("VISIBLE", System.Type.GetType("System.String"))
                .Add("READONLY", System.Type.GetType("System.String"))
                .Add("ROWHIDE", System.Type.GetType("System.String"))
                .Add("CLEARCTL", System.Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", System.Type.GetType("System.String"))
            End With

        Catch
            Throw
        End Try
    End Function

    Public Function FnAssignToDataset()
        Try
            Dim DtRow As DataRow
            Dim objRow As DataRow
            Dim TblCntrlRow As DataRow
            Dim TblCntrlDefRow As DataRow
            Dim TblOMTaskRow As DataRow

            ' Row 0 is recreated if the reply left a table empty, because every write below
            ' targets Rows(0).
            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                DtRow = dsFlds.Tables("FAS_tTaskBrLink").NewRow()
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(DtRow)
            End If

            objRow = dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
            objRow("BrId") = TXTBrId.Text
            ' A DropDownList with items always has a SelectedItem, but an empty list gives Nothing
            ' here and this line throws.
            objRow("ExecTime") = CBOExecTime.SelectedItem.Value


            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                TblCntrlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(TblCntrlRow)
            End If

            objRow = dsFlds.Tables("TBLCONTROL").Rows(0)
            objRow("BusnsDt") = TTDBusnsDt.Text

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                TblCntrlDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TblCntrlDefRow)
            End If
            objRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            objRow("HDU_PK_ID") = HDN_HDU_PK_ID.Value

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                TblOMTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(TblOMTaskRow)
            End If

            'Check for the Control Enable Property and add to the Table
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function

    Public Function FnRetriveFromDs()
        Try
            ' The status bar cells are filled from the event collection, not from dsFlds.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")

            Dim DtRow As DataRow
            Dim objRow As DataRow
            Dim TblCntrlRow As DataRow
            Dim TblCntrlDefRow As DataRow
            Dim TblOMTaskRow As DataRow

            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                DtRow = dsFlds.Tables("FAS_tTaskBrLink").NewRow()
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(DtRow)
            End If

            objRow = dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
            ' FnChkDBNull turns the DBNull left by FnInitDataset into a string before it reaches a
            ' control.
            TXTBrId.Text = FnChkDBNull(objRow("BrId"), "String")
            CBOExecTime.ClearSelection()
            ' A DropDownList may have only one selected item, so the selection is cleared before
            ' the stored value is selected; the stored ExecTime must exist in the list or
            ' FindByValue returns Nothing and this line throws.
            CBOExecTime.Items.FindByValue(FnChkDBNull(objRow("ExecTime"), "String")).Selected = True

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                TblCntrlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(TblCntrlRow)
            End If

            objRow = dsFlds.Tables("TBLCONTROL").Rows(0)
            TTDBusnsDt.Text = FnChkDBNull(objRow("BusnsDt"), "String")
            GRDFailedTsk.GetGridXml = FnChkDBNull(objRow("FailedTsk_GrdXml"), "String")

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                TblCntrlDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TblCntrlDefRow)
            End If
            objRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            HDN_HDU_PK_ID.Value = FnChkDBNull(objRow("HDU_PK_ID"), "String")

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                TblOMTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(TblOMTaskRow)
            End If

            'Call the Enable/Disable of Tasks and Visible/Invisible Function
            Dim LVBsegTaskGroup As String
            LVBsegTaskGroup = FnGetOMTaskGroup(dsFlds)

        Catch
            Throw
        End Try
    End Function

#End Region

    Public Function FnClearParentFrmCtls()
        Try
            'Call each Parent Form control's clear function here ex: Call FnClearCtls to Clear Controls On Parent Form
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearCtls()
        Try
            'Clear all Fields of that page in this function except key fields
            HDN_HDU_PK_ID.Value = ""

        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try
            'Call each Parent Form control's clear function here ex: Call FnClearKeyCtls to Clear Key Controls On Parent Form
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearKeyCtls()
        Try
            'Clear all Key Fields of that page in this function
            CBOExecTime.ClearSelection()

        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstCtl()
        Try
            'Call the Set Focus fucntion here and pass the control name
            'Ex:Call SetFocus("Control Name")
            If IsChildPage = True Then
            Else
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmCtls(ByVal [Enabled] As Boolean)
        Try
            'This function is used for Enable and disable for Parent form Controls
            'Call the appropriate Function, if needed here
            'Ex:Call FnEnableCtls([Enabled])
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableCtls(ByVal [Enabled] As Boolean)
        Try
            'Disable or enable all Field Components here except key fields
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal [Enabled] As Boolean)
        Try
            'This function is called to disable and enable Buttons In the Toolbar for Parent, That Particular Page will
            'have the Values as Per the Parameters Passed. As in Detail Page normally only Save and Reset Buttons will be Enabled
            'and the rest will be disabled. Only when the page is called from Parent the expand Button will be allowed
            'Ex:Call FnEnableToolBarBtns([Enabled])
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableBtnCtls(ByVal [Enabled] As Boolean)
        Try
            'Disable or enable the Local Buttons Here
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal [Enabled] As Boolean)
        Try
            'Call each Parent Form control's enable and disable here ex: Call FnEnableKeyCtls([Enable]) to Enable/Disable Key Controls On Parent Form
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableKeyCtls(ByVal [Enabled] As Boolean)
        Try
            'Disable or enable all Key Fields Components here
            TXTBrId.Enabled = [Enabled]
            CBOExecTime.Enabled = [Enabled]
            TTDBusnsDt.Enabled = [Enabled]
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal [Enabled] As Boolean)
        Try
            'Call each Parent Form control's enable and disable here ex:Call FnEnableSubKeyCtls([Enable]) to Enable/Disable SubKey Controls On Parent Form
        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubKeyCtls(ByVal [Enabled] As Boolean)
        Try
            'Disable or enable Control which contains Page ID and Label of Subkey controls Here
            '*****If no sub key controls then leave this function without any code. dont delete

            TTFTXTBrId.Disabled = Not [Enabled]
            ' The old class is removed first so exactly one class value is kept.
            TTFTXTBrId.Attributes.Remove("Class")
            If ([Enabled] = True) Then TTFTXTBrId.Attributes.Add("Class", "find") Else TTFTXTBrId.Attributes.Add("Class", "finddisabled")

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal [Enabled] As Boolean)
        Try
            'Call each Parent Form control's enable and disable here ex: Call FnEnableSubCtls([Enable]) to Enable/Disable SubKey Controls On Parent Form

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubCtls(ByVal [Enabled] As Boolean)

        Try
            'Disable or enable Control which contains Page ID and Label of Non Key Fileds, non key filed has the control to navigate to other page
            '*****If no sub controls then leave this function without any code. dont delete
        Catch
            Throw
        End Try
    End Function

    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        'This function is used to set a field into Hidden Field and used to save the Value during Add/Save of Detail rows
        'if the User Data Comes from Child Window the value is assigned to Hidden field, For that control TextChange Event
        'should be raised for the value to be saved after the Child Window closes and Refires event
        'this Function always Assigns when reading from Dataset, doesnot matter what value is setxml
        'in case of gets from the control should be called at the time of collecting data from Field During Add/Save
        Try
            ' Hdnxml is only overwritten when SetXml is True; otherwise this call does nothing.
            If SetXml = True Then Hdnxml.Value = dsFlds.Tables(TableName).Rows(0)(CtlName)
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearDataset()
        Try
            Dim DtRow As DataRow
            Dim objRow As DataRow
            Dim TblCntrlRow As DataRow
            Dim TblCntrlDefRow As DataRow
            Dim TblOMTaskRow As DataRow

            If dsFlds.Tables("FAS_tTaskBrLink").Rows.Count <= 0 Then
                DtRow = dsFlds.Tables("FAS_tTaskBrLink").NewRow()
                dsFlds.Tables("FAS_tTaskBrLink").Rows.Add(DtRow)
            End If

            objRow = dsFlds.Tables("FAS_tTaskBrLink").Rows(0)
            ' Fields are blanked to empty strings, not DBNull, so the next send carries empty
            ' values.
            objRow("BrId") = ""
            objRow("ExecTime") = ""


            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                TblCntrlRow = dsFlds.Tables("TBLCONTROL").NewRow()
                dsFlds.Tables("TBLCONTROL").Rows.Add(TblCntrlRow)
            End If

            objRow = dsFlds.Tables("TBLCONTROL").Rows(0)
            objRow("BusnsDt") = ""

            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                TblCntrlDefRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(TblCntrlDefRow)
            End If
            objRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            objRow("HDU_PK_ID") = ""

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                TblOMTaskRow = dsFlds.Tables("TBLOMTASK").NewRow()
                dsFlds.Tables("TBLOMTASK").Rows.Add(TblOMTaskRow)
            End If

            'Check for the Control Enable Property and add to the Table
            ProcClearOMTaskDS(dsFlds)

        Catch
            Throw
        End Try
    End Function


    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        'this general Function to show all Non key ctls
        Try
            ' On a child page every parent control stays disabled whatever ShwNonKeyflds is.
            If IsChildPage = True Then

                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)

            Else

                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                ' Key and non-key controls are always set opposite: showing non-key fields locks
                ' the keys, and the reverse.
                FnEnableParentFrmKeyCtls(Not (ShwNonKeyflds))
                FnEnableParentFrmSubKeyCtls(Not (ShwNonKeyflds))

            End If
            ' This page's own controls follow the same opposite rule on both parent and child
            ' pages.
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not (ShwNonKeyflds))
            FnEnableSubKeyCtls(Not (ShwNonKeyflds))
            If IsSetFocus = True Then
                If ShwNonKeyflds = True Then
                    FnFocusToFirstCtl() 'Set Focus to First Control
                Else
                    FnFocusToFirstKCtl()
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage = True Then
                ' Focus is set only when the branch field is enabled, so it is skipped while the
                ' keys are locked.
                If TXTBrId.Enabled = True Then Call SetFocus("TXTBrId")
            Else
                If TXTBrId.Enabled = True Then Call SetFocus("TXTBrId")
            End If
        Catch
            Throw
        End Try
    End Function

#Region "UI Functions"
    Public Function FnExecuteValues() As Object
        Dim StrRetData() As String

        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'First Set Xml String
            StrRetData = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

            'Now Get the Value from the OM and assign it to Dataset 
            'and fill the ReturnValue for Void function and Values to Values variable for Function
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = StrRetData(0)

            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Task Procedure"
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Dim StrRetData() As String

        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'First Set Xml String
            StrRetData = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName)

            'Now Get the Value from the OM and assign it to Dataset 
            'and fill the ReturnValue for Void function and Values to Values variable for Function
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = StrRetData(0)

            FnExecuteTask()

        Catch
            Throw
        End Try
    End Function

    Public Function FnPageInitFuncs() As String
        Dim StrRetData() As String
        Try
            ' Unlike the other round trips, controls are not copied into dsFlds first, so the
            ' request carries whatever dsFlds already holds.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            'First Set Xml String
            StrRetData = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            'Now Get the Value from the OM and assign it to Dataset 
            'and fill the ReturnValue for Void function and Values to Values variable for Function
            objXmlMsg.FuncGetXMLString(StrRetData(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = StrRetData(0)

            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim ArrValue() As String
            Dim ArrCount, ArrIndex As Integer
            ArrValue = Split(Value, "|")
            ArrCount = ArrValue.Length - 1
            For ArrIndex = 0 To ArrCount
                If FnName <> "" Then
                    ' FnSplitTaskGrp starts as Nothing, and Nothing + String yields the string, so
                    ' the first call appends to an empty result.
                    FnSplitTaskGrp = FnSplitTaskGrp + FnName + "('" + ArrValue(ArrIndex) + "');"
                Else

                    ' With an empty FnName each task runs on the server and the function returns
                    ' Nothing, since nothing is appended.
                    FnExeCuteServerTasks(ArrValue(ArrIndex))

                End If
            Next
            Return FnSplitTaskGrp
        Catch
            Throw
        End Try
    End Function

    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Dim strMsg As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' A missing ViewState value compares equal to "" here, so no script is registered and
            ' no server task runs.
            If ViewState("ScrTaskName") <> "" Then
                ' The reply's evTaskName is a '|'-separated list; for "A|B" this builds
                ' FnExecuteTasks('A');FnExecuteTasks('B'); as a browser script.
                strMsg = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If IsFromPB = False Then
                    ' A startup script registered under a key already used in this request is
                    ' ignored, so only the first task script per key reaches the browser; the
                    ' postback path uses its own key so both can appear.
                    RegisterStartupScript("ExecuteTask", strMsg)
                Else
                    RegisterStartupScript("DefaultExecuteTask", strMsg)
                End If
                ' The same task list is then run on the server, after the browser script has been
                ' queued, and the entity collection is stored only once both are done.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function


#End Region
End Class
End Namespace
