' Mirrors the page's form fields in the shared DataSet dsFlds and sends that DataSet on server
' round trips. FnInitDataset builds four tables, each holding one row. FnAssignToDataset copies
' control values into those rows, FnRetriveFromDs copies them back into the controls, and
' FnClearDataset and the FnClear methods blank either side. Each round-trip method stamps
' evDateTime, serializes dsFlds through objXmlMsg, hands the XML to objOMan, loads element 1 of
' the reply back through objXmlMsg, returns element 0, and finally calls FnExecuteTask.
' FnExecuteTask turns the "|"-separated evTaskName value into client script calls and server task
' calls. FnInitDataset must run before any other method that indexes dsFlds tables by name.
Option Explicit On
Imports System.Web
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page

#Region "Page Specific Control Functions"
    ''' <summary>
    ''' Replaces dsFlds with a new DataSet named DETAIL. Each table gets its single row before its
    ''' columns exist. Columns added afterwards appear on that existing row holding DBNull, and
    ''' FnRetriveFromDs passes every read through FnChkDBNull. Each D-prefixed column (DBrID,
    ''' DGLHeadID, DGLHeadTo) pairs with a DTXT control, and its plain twin pairs with the matching
    ''' TXT control.
    ''' </summary>
    Public Function FnInitDataset()
        ' The Catch only rethrows, so any exception, such as a misspelt table name, reaches the
        ' caller unchanged with its original stack trace; the same pattern recurs in every method
        ' below.
        Try
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            '****Assigning table to dataset****
            dsFlds.Tables.Add("FAS_tGL")
            Dim DR As DataRow
            Dim DC As DataColumnCollection

            '****Assigning columns to table in dataset****
            DR = dsFlds.Tables("FAS_tGL").NewRow
            dsFlds.Tables("FAS_tGL").Rows.Add(DR)
            DC = dsFlds.Tables("FAS_tGL").Columns
            With DC
                .Add("DBrID", System.Type.GetType("System.String"))
                .Add("BrID", System.Type.GetType("System.String"))
                .Add("DGLHeadID", System.Type.GetType("System.String"))
                .Add("GLHeadID", System.Type.GetType("System.String"))
                .Add("DGLHeadTo", System.Type.GetType("System.String"))
                .Add("GLHeadTo", System.Type.GetType("System.String"))
                .Add("BusnsDt", System.Type.GetType("System.String"))
                .Add("FromDate", System.Type.GetType("System.String"))
                .Add("ToDate", System.Type.GetType("System.String"))
            End With
            '****Assigning table to dataset****
            dsFlds.Tables.Add("TBLCONTROL")
            Dim DRTBLCONTROL As DataRow
            Dim DCTBLCONTROL As DataColumnCollection

            '****Assigning columns to table in dataset****
            DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
            dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            DCTBLCONTROL = dsFlds.Tables("TBLCONTROL").Columns
            With DCTBLCONTROL
                .Add("CboDate", System.Type.GetType("System.String"))
            End With
            '****Assigning table to dataset****
            dsFlds.Tables.Add("TBLCONTROLDEF")
            Dim DRTBLCONTROLDEF As DataRow
            Dim DCTBLCONTROLDEF As DataColumnCollection

            '****Assigning columns to table in dataset****
            DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            DCTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").Columns
            With DCTBLCONTROLDEF
                .Add("HDU_PK_ID", System.Type.GetType("System.String"))
                .Add("URL", System.Type.GetType("System.String"))
                .Add("DynTlBrChange", System.Type.GetType("System.String"))
            End With
            '****Assigning table to dataset****
            dsFlds.Tables.Add("TBLOMTASK")
            ' TBLOMTASK gets columns but no values from this page; its contents are managed by
            ' ProcClearOMTaskDS and FnGetOMTaskGroup, which receive the whole DataSet.
            Dim DRGLENQ As DataRow
            Dim DCGLENQ As DataColumnCollection

            '****Assigning columns to table in dataset****
            DRGLENQ = dsFlds.Tables("TBLOMTASK").NewRow
            dsFlds.Tables("TBLOMTASK").Rows.Add(DRGLENQ)
            DCGLENQ = dsFlds.Tables("TBLOMTASK").Columns
            With DCGLENQ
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

    ''' <summary>
    ''' Copies the current control values into row 0 of each table; every round-trip method calls
    ''' this first so the outgoing XML reflects what the user typed.
    ''' </summary>
    Public Function FnAssignToDataset()
        Try

            Dim DR As DataRow
            ' If the table has lost its row, one is recreated so the Rows(0) access below cannot
            ' fail on an empty table; the same guard precedes every Rows(0) use in this file.
            If dsFlds.Tables("FAS_tGL").Rows.Count <= 0 Then
                DR = dsFlds.Tables("FAS_tGL").NewRow
                dsFlds.Tables("FAS_tGL").Rows.Add(DR)
            End If
            With dsFlds.Tables("FAS_tGL").Rows(0)
                .Item("DBrID") = DTXTBrID.Text
                .Item("BrID") = TXTBrID.Text
                .Item("DGLHeadID") = DTXTGLHeadID.Text
                .Item("GLHeadID") = TXTGLHeadID.Text
                .Item("DGLHeadTo") = DTXTGLHeadTo.Text
                .Item("GLHeadTo") = TXTGLHeadTo.Text
                .Item("BusnsDt") = TTDBusnsDt.Text
                .Item("FromDate") = TTDFromDate.Text
                .Item("ToDate") = TTDToDate.Text
            End With
            Dim DRTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Stores the selected item's Value rather than its display text; FnRetriveFromDs
                ' later finds the item again with FindByValue on that same value.
                .Item("CboDate") = CBOCboDate.SelectedItem.Value
            End With
            Dim DRTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
            End With
            Dim DRGLENQ As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRGLENQ = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRGLENQ)
            End If
            ' TBLOMTASK's row is only ensured here and never filled field by field;
            ' ProcClearOMTaskDS is then handed the whole DataSet.
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverse of FnAssignToDataset: pushes row 0 of each table back into the controls. It first
    ''' fills the status labels from the evRecStatus, evRecModifiedStatus, evModifiedBy and
    ''' evModifiedDate columns read through FnRtnColValue.
    ''' </summary>
    Public Function FnRetriveFromDs()
        Try
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim DR As DataRow
            If dsFlds.Tables("FAS_tGL").Rows.Count <= 0 Then
                DR = dsFlds.Tables("FAS_tGL").NewRow
                dsFlds.Tables("FAS_tGL").Rows.Add(DR)
            End If
            With dsFlds.Tables("FAS_tGL").Rows(0)
                DTXTBrID.Text = (FnChkDBNull(.Item("DBrID"), "String"))
                TXTBrID.Text = (FnChkDBNull(.Item("BrID"), "String"))
                DTXTGLHeadID.Text = (FnChkDBNull(.Item("DGLHeadID"), "String"))
                TXTGLHeadID.Text = (FnChkDBNull(.Item("GLHeadID"), "String"))
                DTXTGLHeadTo.Text = (FnChkDBNull(.Item("DGLHeadTo"), "String"))
                TXTGLHeadTo.Text = (FnChkDBNull(.Item("GLHeadTo"), "String"))
                TTDBusnsDt.Text = (FnChkDBNull(.Item("BusnsDt"), "String"))
                TTDFromDate.Text = (FnChkDBNull(.Item("FromDate"), "String"))
                TTDToDate.Text = (FnChkDBNull(.Item("ToDate"), "String"))
            End With
            Dim DRTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' ClearSelection comes first so only the matched item ends up selected.
                ' FindByValue returns Nothing when no list item carries the stored CboDate value,
                ' so that value must match one of the list's values.
                CBOCboDate.ClearSelection()
                CBOCboDate.Items.FindByValue((FnChkDBNull(.Item("CboDate"), "String"))).Selected = True
            End With
            Dim DRTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = (FnChkDBNull(.Item("HDU_PK_ID"), "String"))
                HDN_URL.Value = (FnChkDBNull(.Item("URL"), "String"))
                HdnDynTlBrChange.Value = (FnChkDBNull(.Item("DynTlBrChange"), "String"))

            End With
            Dim DRGLENQ As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRGLENQ = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRGLENQ)
            End If
            ' Called only after TBLOMTASK is known to hold a row, mirroring the ProcClearOMTaskDS
            ' call in FnAssignToDataset.
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try

    End Function

    Public Function FnClearParentFrmCtls()
        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Blanks only the three hidden fields; key controls are blanked separately by FnClearKeyCtls,
    ''' and neither method touches dsFlds.
    ''' </summary>
    Public Function FnClearCtls()
        Try
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
        Catch
            Throw
        End Try
    End Function

    Public Function FnClearParentFrmKeyCtls()
        Try

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Clears both the TXT key boxes and their DTXT companions, plus the date controls and the
    ''' combo selection. Because dsFlds is not changed, a following FnAssignToDataset is what
    ''' carries the blanks into the DataSet.
    ''' </summary>
    Public Function FnClearKeyCtls()
        Try

            DTXTBrID.Text = ""
            TXTBrID.Text = ""
            DTXTGLHeadID.Text = ""
            TXTGLHeadID.Text = ""
            DTXTGLHeadTo.Text = ""
            TXTGLHeadTo.Text = ""
            CBOCboDate.ClearSelection()
            TTDBusnsDt.Text = ""
            TTDFromDate.Text = ""
            TTDToDate.Text = ""
        Catch
            Throw
        End Try

    End Function

    Public Function FnFocusToFirstCtl()
        Try
            If IsChildPage Then
            Else
            End If
        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Enable or Disable Controls in Parent Frame and Child Frame"
    Public Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
    Public Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function


    ''' <summary>
    ''' Toggles only the editable TXT key boxes, the combo and the date controls; the DTXT
    ''' companions keep whatever state they had. FnShowNonKeyFlds calls this with the inverse of its
    ''' non-key flag.
    ''' </summary>
    Public Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            TXTBrID.Enabled = Enabled
            TXTGLHeadID.Enabled = Enabled
            TXTGLHeadTo.Enabled = Enabled
            CBOCboDate.Enabled = Enabled
            TTDBusnsDt.Enabled = Enabled
            TTDFromDate.Enabled = Enabled
            TTDToDate.Enabled = Enabled
        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Handles the TTF controls, which expose Disabled rather than Enabled, so the flag is
    ''' inverted. The Class attribute is removed before being re-added, leaving exactly one class
    ''' value. For example, Enabled=False gives Disabled=True with class "finddisabled";
    ''' Enabled=True gives class "find".
    ''' </summary>
    Public Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try

            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTGLHeadID.Disabled = Not Enabled
            TTFTXTGLHeadTo.Disabled = Not Enabled
            TTFTXTBrID.Attributes.Remove("Class")
            TTFTXTGLHeadID.Attributes.Remove("Class")
            TTFTXTGLHeadTo.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrID.Attributes.Add("Class", "find")
                TTFTXTGLHeadID.Attributes.Add("Class", "find")
                TTFTXTGLHeadTo.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
                TTFTXTGLHeadID.Attributes.Add("Class", "finddisabled")
                TTFTXTGLHeadTo.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try

    End Function

    Public Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function

    Public Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try

        Catch
            Throw
        End Try
    End Function
#End Region
#Region "Get Set Methods of Controls for AddDet Page"
    ''' <summary>
    ''' With SetXml True, copies the cell at row 0, column CtlName of table TableName into Hdnxml;
    ''' with SetXml False it changes nothing. The table needs a row and the named column, or the
    ''' lookup throws.
    ''' </summary>
    Public Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String, ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                Hdnxml.Value = dsFlds.Tables(TableName).Rows(0).Item(CtlName)
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Resets row 0 of each table to empty strings rather than DBNull, so the columns keep the same
    ''' shape that FnAssignToDataset produces. TBLOMTASK is again left to ProcClearOMTaskDS.
    ''' </summary>
    Public Function FnClearDataset()
        Try
            Dim DR As DataRow
            If dsFlds.Tables("FAS_tGL").Rows.Count <= 0 Then
                DR = dsFlds.Tables("FAS_tGL").NewRow
                dsFlds.Tables("FAS_tGL").Rows.Add(DR)
            End If
            With dsFlds.Tables("FAS_tGL").Rows(0)
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("DGLHeadID") = ""
                .Item("GLHeadID") = ""
                .Item("DGLHeadTo") = ""
                .Item("GLHeadTo") = ""
                .Item("BusnsDt") = ""
                .Item("FromDate") = ""
                .Item("ToDate") = ""
            End With
            Dim DRTBLCONTROL As DataRow
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                DRTBLCONTROL = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(DRTBLCONTROL)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("CboDate") = ""
            End With
            Dim DRTBLCONTROLDEF As DataRow
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRTBLCONTROLDEF = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRTBLCONTROLDEF)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
            End With
            Dim DRGLENQ As DataRow
            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                DRGLENQ = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(DRGLENQ)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function

#Region "NonKey and Key Fields Enable Disable"
    ''' <summary>
    ''' Switches the form between key entry and non-key entry: key controls are enabled exactly when
    ''' non-key ones are disabled. On a child page every parent-frame group is forced off whatever
    ''' the flag. For example, a non-child page with ShwNonKeyflds=False enables the parent and
    ''' child key groups, disables the non-key groups, and sends focus through FnFocusToFirstKCtl.
    ''' </summary>
    Public Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
            If IsChildPage Then
                FnEnableParentFrmCtls(False)
                FnEnableParentFrmSubCtls(False)
                FnEnableParentFrmKeyCtls(False)
                FnEnableParentFrmSubKeyCtls(False)
            Else
                'Enable or Disable Controls in Parent Frame
                FnEnableParentFrmCtls(ShwNonKeyflds)
                FnEnableParentFrmSubCtls(ShwNonKeyflds)
                FnEnableParentFrmKeyCtls(Not ShwNonKeyflds)
                FnEnableParentFrmSubKeyCtls(Not ShwNonKeyflds)
            End If
            'Enable or Disable Controls in Child Frame
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)
            ' Focus moves only when IsSetFocus is True, which the Optional default provides;
            ' callers pass False to change enablement without moving focus.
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
    ''' Both branches focus TXTBrID, and only when it is enabled, so a disabled key box never
    ''' receives focus.
    ''' </summary>
    Public Function FnFocusToFirstKCtl()
        Try
            If IsChildPage Then
                If TXTBrID.Enabled Then SetFocus("TXTBrID")
            Else
                If TXTBrID.Enabled Then SetFocus("TXTBrID")
            End If
        Catch
            Throw
        End Try
    End Function

#End Region
#Region "The Following Operations are processed in Dataset and returned as a String along with other Values "
    ''' <summary>
    ''' Full save path: the form is copied in, evDateTime is stamped, and the serialized DataSet
    ''' goes to FnSetToDB. The reply array needs at least two elements: element 1 is loaded back
    ''' into dsFlds and element 0 becomes the return value. The timestamp joins the date formatted
    ''' with Global_asax.DateFormat, two spaces and TimeOfDay.ToString, so 14:05:30.5 is rendered as
    ''' "14:05:30.5000000".
    ''' </summary>
    Public Function FnExecuteValues()
        Try
            FnAssignToDataset()
            'After form submission,resets the form mode,message,trantype
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Insert  ,Update and Delete , Retrieve will happen here.
            Dim arr() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Setting the values returned based upon TransactionContext and Transaction code
            objXmlMsg.FuncGetXMLString(arr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = arr(0)
            ' FnExecuteTask runs last, after the reply has been passed to FuncGetXMLString, so it
            ' reads evTaskName only after the reply has been processed.
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Follows exactly the same steps and calls as FnExecuteValues, including FnSetToDB, differing
    ''' only in its name.
    ''' </summary>
    Public Function FnPrintValues()
        Try
            FnAssignToDataset()
            'After form submission,resets the form mode,message,trantype
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Insert  ,Update and Delete , Retrieve will happen here.
            Dim arr() As String = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            'Setting the values returned based upon TransactionContext and Transaction code
            objXmlMsg.FuncGetXMLString(arr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = arr(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Same sequence as FnExecuteValues, but the serialized DataSet goes to FnCallFrmUIEvent
    ''' together with the control and event names that triggered it.
    ''' </summary>
    Public Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            FnAssignToDataset()
            'After form submission,resets the form mode,message,trantype
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'Insert  ,Update and Delete , Retrieve will happen here.
            Dim arr() As String = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), CtlName, EventName, blnAllowOverride)
            'Setting the values returned based upon TransactionContext and Transaction code
            objXmlMsg.FuncGetXMLString(arr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = arr(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other round-trip methods, this does not call FnAssignToDataset first, so it sends
    ''' whatever dsFlds already holds, for example the empty rows from FnInitDataset.
    ''' </summary>
    Public Function FnPageInitFuncs() As String
        Try
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim arr() As String = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(arr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = arr(0)
            FnExecuteTask()
        Catch
            Throw
        End Try

    End Function
#End Region

#Region " Execute Client Task Group"
    ''' <summary>
    ''' Splits Value on "|" and either builds script text or runs server tasks, depending on whether
    ''' FnName is empty. For example, Value "A|B" with FnName "FnExecuteTasks" returns
    ''' "FnExecuteTasks('A');FnExecuteTasks('B');". With an empty FnName each piece goes to
    ''' FnExeCuteServerTasks and TaskString is never assigned.
    ''' </summary>
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try
            Dim sArr() As String
            Dim iCnt As Integer
            Dim TaskString As String
            sArr = Split(Value, "|")
            For iCnt = 0 To sArr.Length() - 1
                If FnName <> "" Then
                    TaskString = TaskString & FnName & "('" & sArr(iCnt) & "');"
                Else
                    FnExeCuteServerTasks(sArr(iCnt))
                End If
            Next
            Return TaskString
        Catch
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Reads evTaskName into ViewState, so the task list persists across postbacks, and does
    ''' nothing when it is empty. The list is processed twice: once into a client startup script and
    ''' once through the server-side split.
    ''' </summary>
    Public Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            If ViewState("ScrTaskName") <> "" Then
                Dim StrScr As String = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                ' RegisterStartupScript keeps only the first script registered under a given key
                ' per request; the two keys therefore let a postback call and a normal call each
                ' emit their own script.
                If Not IsFromPB Then
                    RegisterStartupScript("ExecuteTask", StrScr)
                Else
                    RegisterStartupScript("DefaultExecuteTask", StrScr)
                End If
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                ' Runs only after both the client and server passes over the task list have been
                ' completed.
                AsgnEntColintoStorage()
            End If

        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns fixed XML under a DETAIL root, the same name given to dsFlds. Each Table element
    ''' maps a page control name to its display caption, and the PGCaption entry carries the page
    ''' title itself.
    ''' </summary>
    Public Function FnXMLforCaption() As String
        Try
            Return "<DETAIL>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>BranchID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnsDt</PageCtlName>    <PageCtlCaption>As On Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>CboDate</PageCtlName>    <PageCtlCaption>Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>FromDate</PageCtlName>    <PageCtlCaption>From Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadID</PageCtlName>    <PageCtlCaption>GLHeadID From</PageCtlCaption>  </Table>  <Table>    <PageCtlName>GLHeadTo</PageCtlName>    <PageCtlCaption>GLHeadID To</PageCtlCaption>  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>GLEnquiry</PageCtlCaption>  </Table>  <Table>    <PageCtlName>ToDate</PageCtlName>    <PageCtlCaption>To Date</PageCtlCaption>  </Table></DETAIL>"
        Catch
            Throw
        End Try

    End Function
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)
    End Function
#End Region

End Class
End Namespace
