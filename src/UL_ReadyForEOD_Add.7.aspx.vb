Namespace WELNONO
Partial Public Class UL_ReadyForEOD_Add
    Inherits System.Web.UI.Page

#Region "Variable"
    'Page level Variables
#End Region ' Region "Variable"

#Region "Page Controls"
#End Region ' Region "Page Controls"

#Region "DataSet definitions"
#End Region ' Region "DataSet definitions"
#Region "Assigning To Dataset"
    'This is the Function for assigning data from the web page to the dataset for the 
    ' operation to be done by the Business Object.
    Function FnAssignToDataset()
        Try
            Dim dr, DRCntrlDef, drom As DataRow

            ' Each table is given a row 0 before use because Rows(0) throws on an empty table. The
            ' same holds for TBLCONTROLDEF and TBLOMTASK below.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            'Assign Database values for dataset rows and columns from text fields if not parent row and only if tables has values.
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                .Item("DBrID") = DTXTBrID.Text
                .Item("BrID") = TXTBrID.Text
                ' The business date is sent as the text shown, not as a parsed date.
                .Item("BusnsDt") = LBLBusnsDt.Text
                ' SelectedItem is Nothing when the list has no items, and this line then throws.
                ' With items, the first is selected by default.
                .Item("Freq") = CBOFreq.SelectedItem.Value
                .Item("OprBrID") = HDNOprBrID.Value
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRCntrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRCntrlDef)
            End If
            'Assign Database values for dataset rows and columns from text fields if not parent row and only if tables has values.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value
                .Item("URL") = HDN_URL.Value
                .Item("DynTlBrChange") = HdnDynTlBrChange.Value
            End With

            'If Dataset table does not have a row, create a row and assign the form values to that row.

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drom = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drom)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region ' Region "Assigning To Dataset"
#Region "Fill Values From DB"
    'This is the Function for assigning data to form from the dataset used to add the 
    ' dataset for the operation to be done by the Business Object.
    Function FnRetriveFromDs()
        Try
            ' Record status and audit cells come from the entity collection, not from the dataset
            ' rows, so they are filled before the rows are read.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            Dim dr, DrCntrlDef, drom As DataRow

            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)

            End If
            'Assign Database values for dataset rows and columns from text fields if not parent row and only if tables has values.
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                DTXTBrID.Text = CStr(FnChkDBNull(.Item("DBrID"), "String"))
                TXTBrID.Text = CStr(FnChkDBNull(.Item("BrID"), "String"))
                LBLBusnsDt.Text = CStr(FnChkDBNull(.Item("BusnsDt"), "String"))
                ' A DropDownList refuses to render with more than one item selected, so the old
                ' selection is cleared before the stored frequency is marked.
                CBOFreq.ClearSelection()
                ' FindByValue returns Nothing when no item has this value, and then setting
                ' Selected throws a NullReferenceException. After FnClearDataset, Freq is "", so
                ' an item with an empty value must exist or this line fails.
                CBOFreq.Items.FindByValue(CStr(FnChkDBNull(.Item("Freq"), "String"))).Selected = True
                HDNOprBrID.Value = CStr(FnChkDBNull(.Item("OprBrID"), "String"))
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DrCntrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DrCntrlDef)

            End If
            'Assign Database values for dataset rows and columns from text fields if not parent row and only if tables has values.
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                HDN_HDU_PK_ID.Value = CStr(FnChkDBNull(.Item("HDU_PK_ID"), "String"))
                HDN_URL.Value = CStr(FnChkDBNull(.Item("URL"), "String"))
                HdnDynTlBrChange.Value = CStr(FnChkDBNull(.Item("DynTlBrChange"), "String"))
            End With

            'If Dataset table does not have a row, create a row and assign the form values to that row.

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drom = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drom)
            End If
            FnGetOMTaskGroup(dsFlds)
        Catch
            Throw
        End Try

    End Function
#End Region ' Region "Fill Values From DB"
#Region "Clearing related functions"

    Function FnClearParentFrmCtls()
        Try
            'Clear the values of the fields in the parent form.


        Catch
            Throw
        End Try
    End Function

    Function FnClearCtls()
        Try
            'Clear the values of the fields in the form.
            HDN_HDU_PK_ID.Value = ""
            HDN_URL.Value = ""
            HdnDynTlBrChange.Value = ""
        Catch
            Throw
        End Try
    End Function

    Function FnClearParentFrmKeyCtls()
        Try
            'Clear the values of the key fields in the parent form.


        Catch
            Throw
        End Try
    End Function

    Function FnClearKeyCtls()
        Try
            'Clear the values of the key fields in the form.
            DTXTBrID.Text = ""
            TXTBrID.Text = ""
            LBLBusnsDt.Text = ""
            ' After ClearSelection a DropDownList still renders its first item as selected, so the
            ' frequency never shows blank.
            CBOFreq.ClearSelection()
        Catch
            Throw
        End Try
    End Function

#End Region ' Region "Clearing related functions"
#Region "Check for Required Fields"
#End Region ' Region "Check for Required Fields"
    Function FnFocusToFirstCtl()
        Try
            'Set Focus on the First Web control in the Page.
            If IsChildPage Then

            Else

            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the control in the Parent form.
            'based on the condition that wether the page is a child page or a parent page can be added here.


        Catch
            Throw
        End Try
    End Function

    Function FnEnableCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the control in the Main form.


        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmBtnCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the control in the Parent form.
            'based on the condition that wether the page is a child page or a parent page can be added here.


        Catch
            Throw
        End Try
    End Function

    Function FnEnableBtnCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the control in the Main form.


        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmKeyCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Key control in the Parent form.
            'based on the condition that wether the page is a child page or a parent page can be added here.


        Catch
            Throw
        End Try
    End Function
    Function FnEnableKeyCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Key control in the form.
            TXTBrID.Enabled = Enabled
            LBLBusnsDt.Enabled = Enabled
            CBOFreq.Enabled = Enabled
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubKeyCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Key control in the Parent form.


        Catch
            Throw
        End Try
    End Function
    Function FnEnableSubKeyCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Key control in the form.
            TTFTXTBrID.Disabled = Not Enabled
            TTFTXTBrID.Attributes.Remove("Class")
            If Enabled Then
                TTFTXTBrID.Attributes.Add("Class", "find")
            Else
                TTFTXTBrID.Attributes.Add("Class", "finddisabled")
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnEnableParentFrmSubCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Sub control in the Parent form.

        Catch
            Throw
        End Try
    End Function

    Function FnEnableSubCtls(ByVal Enabled As Boolean)
        Try
            'Enable or disable the Sub control in the form.

        Catch
            Throw
        End Try
    End Function

#Region "Addition Deletion function"
    Function FnGetOrSetAddDet(ByVal CtlName As String, ByVal TableName As String _
    , ByVal SetXml As Boolean)
        Try
            If SetXml = True Then
                ' When SetXml is False nothing happens. Otherwise row 0 of TableName must exist,
                ' and CStr throws if the column holds DBNull.
                Hdnxml.Value = CStr(dsFlds.Tables(TableName).Rows(0)(CtlName))
            End If
        Catch
            Throw
        End Try
    End Function
#End Region ' Region "Addition Deletion function"
#Region "Dataset Manupulation"
    Function FnClearDataset()
        Try
            Dim dr, DRCntrlDef, drom As DataRow

            'Clear the values in the Dataset.
            If dsFlds.Tables("TBLCONTROL").Rows.Count <= 0 Then
                dr = dsFlds.Tables("TBLCONTROL").NewRow
                dsFlds.Tables("TBLCONTROL").Rows.Add(dr)
            End If
            With dsFlds.Tables("TBLCONTROL").Rows(0)
                ' Fields are blanked with "" rather than DBNull. A later FnRetriveFromDs then
                ' shows empty text, and the frequency lookup searches for "".
                .Item("DBrID") = ""
                .Item("BrID") = ""
                .Item("BusnsDt") = ""
                .Item("Freq") = ""
                .Item("OprBrID") = ""
            End With
            If dsFlds.Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                DRCntrlDef = dsFlds.Tables("TBLCONTROLDEF").NewRow
                dsFlds.Tables("TBLCONTROLDEF").Rows.Add(DRCntrlDef)
            End If
            With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                .Item("HDU_PK_ID") = ""
                .Item("URL") = ""
                .Item("DynTlBrChange") = ""
            End With

            'If Dataset table does not have a row, create a row and assign the form values to that row.

            If dsFlds.Tables("TBLOMTASK").Rows.Count <= 0 Then
                drom = dsFlds.Tables("TBLOMTASK").NewRow
                dsFlds.Tables("TBLOMTASK").Rows.Add(drom)
            End If
            ProcClearOMTaskDS(dsFlds)
        Catch
            Throw
        End Try
    End Function
#End Region ' Region "Dataset Manupulation"

#Region "Page Control Authorisations"
    ''' <summary>
    ''' On a child page every parent-form control is disabled whatever ShwNonKeyflds is. Otherwise
    ''' key and non-key controls are always set to opposite states.
    ''' </summary>
    Function FnShowNonKeyFlds(ByVal ShwNonKeyflds As Boolean, Optional ByVal IsSetFocus As Boolean = True)
        Try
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
            FnEnableCtls(ShwNonKeyflds)
            FnEnableSubCtls(ShwNonKeyflds)
            FnEnableKeyCtls(Not ShwNonKeyflds)
            FnEnableSubKeyCtls(Not ShwNonKeyflds)

            ' IsSetFocus = default value is true which will be passed true(default), in other case from calling page will normally be false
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
    '-----------------------------------------------------------------
    Function FnFocusToFirstKCtl()
        Try
            'Set Focus on the First Web control in the Page.
            If IsChildPage Then


                ' SetFocus is called only for an enabled control. Both branches do the same,
                ' whichever kind of page this is.
                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If

            Else

                If TXTBrID.Enabled = True Then
                    SetFocus("TXTBrID")
                End If

            End If
        Catch
            Throw
        End Try
    End Function
#End Region ' Region "Page Control Authorisations"
#Region "Execute Related Functions"
    'This is the main OM call function that calls the Business object and thru that Data Access
    Function FnExecuteValues()
        Try
            'Assign the Dataset for Call the Desired Operation to be done thru The Business Object.
            FnAssignToDataset()
            ' evDateTime is the date in Global_asax.DateFormat, two spaces, then TimeOfDay. For
            ' example the time part reads "14:05:09.1234567", with the fraction shown when it is
            ' not zero.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strmsg() As String
            ' strmsg(0) is the result message and strmsg(1) is the reply XML. The reply must have
            ' at least two elements or the indexing throws.
            strmsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            ' The reply is unpacked back into ColnEntVar and dsFlds before FnExecuteTask, so the
            ' task list it reads comes from this call.
            objXmlMsg.FuncGetXMLString(strmsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnExecuteValues = strmsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#End Region '  Region "Execute Related Functions"

#Region "Print Page Related Functions"
    'This is the main OM call function that calls the Business object and thru that Data Access
    Function FnPrintValues()
        Try
            'Assign the Dataset for Call the Desired Operation to be done thru The Business Object.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strmsg() As String
            ' This makes the same FnSetToDB round trip as FnExecuteValues, so printing also sends
            ' the record through the save call.
            strmsg = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strmsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPrintValues = strmsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region ' Region "Print Page Related Functions"

#Region "UI Event Return Functions"
    Function FnUIEventRtnFuncs(ByVal CtlName As String, ByVal EventName As String) As String
        Try
            'Assign the Dataset for Call the Desired Operation to be done thru The Business Object.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strmsg() As String
            ' The same round trip as a save, but the control and event that raised it are passed
            ' so the business layer can react to that event alone.
            strmsg = objOMan.FnCallFrmUIEvent(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg) _
                                              , CtlName, EventName, blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strmsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnUIEventRtnFuncs = strmsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function
#End Region 'Region "UI Event Return Functions"
    Function FnPageInitFuncs() As String
        Try
            'acts as a common function to set the entity collection variable data and xml message variable on page init.
            'Apply the call for the init page function. Which should be there in each of the OM classes.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim strmsg() As String
            ' The form is not copied into dsFlds first, so the init call sends the dataset as it
            ' stands.
            strmsg = objOMan.FnInitPage(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strmsg(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnPageInitFuncs = strmsg(0)
            FnExecuteTask()
        Catch
            Throw
        End Try
    End Function

#Region "Page Task Related "
    Private Function FnSplitTaskGrp(ByVal Value As String, ByVal FnName As String) As String
        Try

            Dim strtemp As String
            ' Task names are separated by "|". For example "A|B" with FnName "FnExecuteTasks"
            ' gives "FnExecuteTasks('A');FnExecuteTasks('B');". A trailing "|" yields an empty
            ' name, which is still passed on as ''.
            Dim StrTemp1() As String = Split(Value, "|")
            For i As Integer = 0 To StrTemp1.Length - 1
                If FnName <> "" Then
                    ' strtemp starts as Nothing, which concatenates as an empty string. When
                    ' FnName is empty the function returns Nothing.
                    strtemp = strtemp & FnName & "('" & StrTemp1(i) & "');"
                Else
                    FnExeCuteServerTasks(StrTemp1(i))
                End If
            Next i
            Return strtemp
        Catch
            Throw
        End Try
    End Function

    Function FnExecuteTask(Optional ByVal IsFromPB As Boolean = False) As String
        Try
            Dim TaskScript As String
            ' The task name is read after the server reply has been unpacked, so it reflects the
            ' call just made. It is kept in ViewState for later requests.
            ViewState("ScrTaskName") = FnRtnColValue("evTaskName")
            ' A missing task name compares equal to "" here, so no script is registered and no
            ' task runs.
            If ViewState("ScrTaskName") <> "" Then

                TaskScript = "<SCRIPT language='javascript'>" & FnSplitTaskGrp(ViewState("ScrTaskName"), "FnExecuteTasks") & "</SCRIPT>"
                If Not (IsFromPB) Then
                    ' RegisterStartupScript ignores a second registration under the same key in
                    ' one request, so only the first task script of a request is emitted under
                    ' this key. The IsFromPB call uses its own key so it neither suppresses nor is
                    ' suppressed by this one.
                    RegisterStartupScript("ExecuteTask", TaskScript)
                Else
                    RegisterStartupScript("DefaultExecuteTask", TaskScript)
                End If
                ' The second pass with an empty name hands each task to FnExeCuteServerTasks
                ' instead of building script. The client script is registered before the server
                ' tasks run.
                FnSplitTaskGrp(ViewState("ScrTaskName"), "")
                AsgnEntColintoStorage()
            End If
        Catch
            Throw
        End Try
    End Function

    Function FnXMLforCaption() As String
        Try


            ' This maps dataset column names to the captions shown for them. OprBrID has an empty
            ' caption, and PGCaption holds the page title.
            Return "<DETAIL>  <Table>    <PageCtlName>BrID</PageCtlName>    <PageCtlCaption>Branch ID</PageCtlCaption>  </Table>  <Table>    <PageCtlName>BusnsDt</PageCtlName>    <PageCtlCaption>Business Date</PageCtlCaption>  </Table>  <Table>    <PageCtlName>Freq</PageCtlName>    <PageCtlCaption>Frequency</PageCtlCaption>  </Table>  <Table>    <PageCtlName>OprBrID</PageCtlName>    <PageCtlCaption />  </Table>  <Table>    <PageCtlName>PGCaption</PageCtlName>    <PageCtlCaption>Ready for EOD</PageCtlCaption>  </Table></DETAIL>"

        Catch
            Throw
        End Try
    End Function

#End Region
    Private Function FnExeCuteServerTasks(ByVal TaskName As String)


    End Function

End Class
End Namespace
