Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Web.Security
Imports System.Web.UI
Imports WELNONOFRW.FRW
Imports System.Web
Imports Xml = System.Xml


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

    Private Function FnInitScrSessions()
        Try
            ' Copy the old value first: the lines below rebuild HdnPageQryStrVal in place as
            ' MID|SCR|MPT|ACR. Each part missing from the query string is taken from this copy at
            ' the same position. Example: old "M1|S1|P1|A1" with only SCR=S2 in the URL gives
            ' "M1|S2|P1|A1".
            Dim StrPrvQryStrVal As String = HdnPageQryStrVal.Value

            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(StrPrvQryStrVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPrvQryStrVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPrvQryStrVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' The fourth part gets no trailing separator, so it ends the string.
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(StrPrvQryStrVal, 4)
            End If
            ' HdnStrTag keeps its earlier value when neither source supplies a fourth part.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Set the checkbox value to boolean
    '''' </summary>
    '''' <param name="Ctrl"></param>
    '''' <returns></returns>
    '''' <remarks></remarks>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' Ctrl is late bound, so it must expose a Checked property. A checked control returns
            ' "Y", anything else "N".
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Set the boolean value to checkbox
    '''' </summary>
    '''' <param name="Ctrl"></param>
    '''' <param name="CtrlValue"></param>
    '''' <remarks></remarks>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)

        Try
            ' Only "Y" checks the box; any other value, including "", unchecks it.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try

    End Function

    ''''<summary>
    ''''To Check the Values null
    ''''</summary>
    ''''<param name="strValue"></param>
    ''''<param name="StrType"></param>
    ''''<returns>string value</returns>
    ''''<remarks></remarks>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object)
        Try
            ' The type name is compared trimmed and upper-cased, so "string" and " Int32" both
            ' match. DBNull becomes "" for String and 0 for the numeric types. The result is
            ' always returned as trimmed text, so 0 comes back as "0".
            Dim StrVal As String = UCase(Trim(StrType))
            Select Case StrVal
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""

                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
                Case Else
            End Select
            ' vbCrLf must be replaced before vbCr and vbLf, otherwise a CRLF pair would become two
            ' spaces instead of one. Example: "A" & vbCrLf & "B" gives "A B".
            strValue = Replace(strValue, vbCrLf, " ")
            strValue = Replace(strValue, vbCr, " ")
            strValue = Replace(strValue, vbLf, " ")
            Return (Trim(strValue))
        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Reads the Query String to know if it is linked with some other page.
    '''' </summary>
    '''' <remarks></remarks>
    Private Function FnVerifyChildPage()
        Try

            ' A missing CHILD parameter means not a child page. A value other than YES or NO
            ' leaves IsChildPage as it already was.
            If Request.QueryString("CHILD") Is Nothing = True Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If

            ViewState("IsChildPage") = IsChildPage

        Catch
            Throw
        End Try

    End Function


    Private Function FnGetItAction()
        Try
            Dim strModuleName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both session entries are keyed by the SCR part of HdnPageQryStrVal, and both must
            ' exist. The parent toolbar action is set as evOprtnTag before the key fields are
            ' restored from the CALLED keyword.
            If Session(strModuleName & "PrntTlBarAXN") Is Nothing = False Then
                If Session(strModuleName & "CALLED") Is Nothing = False Then
                    FnChangeColValues("evOprtnTag", Session(strModuleName & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strModuleName & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    'Function definition added on 15-02-2010.
    'This function is used to set the properties of the Controls based on the value defined in the Column OMTASK in the table sysTXNSCRDETAIL
    'Added to correct the defect 97000
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim I As Integer
            Dim Str, StrCtlID, CtlEnable, StrTaskRoVis, CtlReadOnly, CtlRowHide, CtlClear, StrFocusToCtrl As String
            Dim objrowcol As DataRow
            For I = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                objrowcol = dsFlds.Tables("TBLOMTASK").Rows(I)
                'Set the Default Value of these variables to Blank.
                StrCtlID = ""
                StrCtlID = Trim(FnChkDBNull(objrowcol("CTLID"), "String"))
                CtlEnable = LCase(Trim(FnChkDBNull(objrowcol("ENABLE"), "String")))
                StrTaskRoVis = LCase(Trim(FnChkDBNull(objrowcol("VISIBLE"), "String")))
                CtlReadOnly = LCase(Trim(FnChkDBNull(objrowcol("READONLY"), "String")))
                CtlRowHide = LCase(Trim(FnChkDBNull(objrowcol("ROWHIDE"), "String")))
                CtlClear = LCase(Trim(FnChkDBNull(objrowcol("CLEARCTL"), "String")))
                StrFocusToCtrl = Trim(FnChkDBNull(objrowcol("FOCUSTOCTRL"), "String"))

                If StrCtlID <> "" Then


                    ' One FnTaskGroupsProp call is added per row with a non-empty CTLID, one per
                    ' line. The four flags are lower-cased, so the client script gets them in one
                    ' case whatever the table holds.
                    Str = _
                     Str & "FnTaskGroupsProp('" & StrCtlID & "','" & CtlEnable & "','" & StrTaskRoVis & "','" & CtlReadOnly & "','" & CtlRowHide & "','" & CtlClear & "')" & vbCrLf

                    ' Every row with a focus control sets focus again, so the last such row wins;
                    ' the same control is kept in ViewState("FocusToCtrl").
                    If StrFocusToCtrl <> "" Then
                        ViewState("FocusToCtrl") = StrFocusToCtrl
                        Me.SetFocus(StrFocusToCtrl)
                    End If
                End If

                objrowcol = Nothing

            Next
            ' Str stays Nothing when no row has a CTLID. Nothing compares equal to "" in
            ' FnGetOMTaskGroup, so no script is registered then.
            Return Str
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrScripts As String = FnOMTaskGroupsProp(dsFlds)
            If StrScripts <> "" Then

                ' The script is kept in ViewState in both branches. The flag passed on tells
                ' ProcRegStartOMTask whether a startup script with the key "OMTask" is already
                ' registered.
                If Me.IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrScripts
                    ProcRegStartOMTask(StrScripts, False)

                Else
                    ViewState("OMTaskGroup") = StrScripts
                    ProcRegStartOMTask(StrScripts, True)
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    ''''<summary>
    ''''In runtime Replacing text to show in Page
    ''''</summary>
    ''''<param name="xmlDoc"></param>
    ''''<param name="strCaptn"></param>
    ''''<param name="StrName"></param>
    ''''<param name="ResValue"></param>
    ''''<returns>string</returns>
    ''''<remarks></remarks>
    Private Function FnAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnChk As Boolean
        Dim strXPath As String
        Dim xmlCtlNode As Xml.XmlNode
        Dim ua As String
        Try
            blnChk = False
            'Code added on 21-Apr-2011 to fix the issue in labels are not assigned with controls.
            If ResValue <> Nothing Then
                strXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlCtlNode = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(xmlCtlNode) Then
                    ' Only the first PageCtlCaption under the matching Table node is overwritten.
                    ' xmlDoc itself is changed, so the caller sees the new caption.
                    Dim xmlCaptionList As Xml.XmlNodeList = xmlCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCaptionList.Count > 0 Then
                        xmlCaptionList.Item(0).InnerText = ResValue
                        blnChk = True
                    End If
                End If
            End If
            ' ResValue is returned only when a caption node was actually written; otherwise
            ' strCaptn comes back unchanged.
            If blnChk = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch Exp As Exception
            Throw
        End Try
    End Function

    ' To Assign the Session Values from the OM
    Private Function FnAssgnSessValFrmOM()
        Try

            Dim strRtnSessionValue(), strGetAllSessionValues() As String
            ' evOMSessionValue is a comma-separated list of key|value pairs. Example: "K1|A,K2|B"
            ' sets Session("K1") = "A" and Session("K2") = "B". Empty entries and entries with an
            ' empty key are skipped.
            If FnRtnColValue("evOMSessionValue") <> "" Then
                strRtnSessionValue = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim i As Int32 = 0
                For i = 0 To strRtnSessionValue.Length - 1
                    If strRtnSessionValue(i) <> "" Then
                        ReDim strGetAllSessionValues(2)
                        ' The split result replaces the array from ReDim; an entry without a "|"
                        ' is skipped.
                        strGetAllSessionValues = FnSplit(strRtnSessionValue(i), "|")
                        If strGetAllSessionValues.Length > 1 AndAlso strGetAllSessionValues(0) <> "" Then
                            Session(strGetAllSessionValues(0)) = strGetAllSessionValues(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    'This function will split the contents and Returns the Strings in an Array
    '-> Strings are splitted based on the Splitter provided.

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            ' Split returns one empty element for an empty Value, never an empty array.
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Other control IDs are ignored.
            Select Case CtlID
                Case "CBOTxnType"
                    FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    FnFillcombo(CBOTxnCyID, "CY")
            End Select
        Catch
            Throw
        End Try
    End Function

    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    Dim StrToolbar() As String
                    StrToolbar = Split(HdnDynTlBrChange.Value, "#")
                    'Record Modified
                    If StrToolbar(0) <> ToolTxt.Value Then
                        'Update the variable to the ViewState and the value to empty
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                'Value Restore
                If ViewState("DynTlBar") <> "" Then
                    Dim StrValue() As String
                    StrValue = Split(ViewState("DynTlBar"), "#")
                    If StrValue(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            'Fill the Combo Box

            Dim ik As Integer
            Dim strSelect As String = "<Select>"
            Dim StrValue As String = ""
            Dim dsNew As DataSet

            'Code added on 29-06-2010 
            'Reason -> NULl check is not done and the Values are accessed directly.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ' evDateTime is set just above so the request built from ColnEntVar carries the
            ' current date and time.
            dsNew = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")

            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelect = ctrlName.SelectedItem.Text
                StrValue = ctrlName.SelectedItem.Value
            End If

            ' The selection is read before Clear so it can be restored on the reloaded list. The
            ' "<Select>" item with value "" is added first, so an empty previous value still finds
            ' a match.
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem("<Select>", ""))
            If dsNew.Tables.Count > 0 Then
                Dim dtmp As DataTable
                dtmp = dsNew.Tables(0)
                If dtmp.Rows.Count > 0 Then
                    For ik = 0 To dtmp.Rows.Count - 1
                        'To avoide showing the text 1 or 2 if we execute SP with multiple number of if else conditions
                        If dtmp.Columns.Count > 1 Then
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(dtmp.Rows(ik).Item(0), dtmp.Rows(ik).Item(1)))
                        Else
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(dtmp.Rows(ik).Item(0), dtmp.Rows(ik).Item(0)))
                        End If
                    Next
                End If
                dtmp = Nothing
            End If
            ' FindByValue returns Nothing when the earlier value is not in the reloaded list, and
            ' then no item is marked as selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(StrValue, "String")).Selected = True

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Gets the Values from the Session and Assigns it to the Page Controls.
    '''' </summary>
    '''' <param name="KeyWords"></param>
    '''' <remarks></remarks>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim StrKeyWrdArr() As String
            Dim i As Integer

            ' The keyword is split on StrSeperator, which must be set before this runs.
            StrKeyWrdArr = Split(KeyWords, StrSeperator)
            ' Starting at index 3 and stopping at the array length means a keyword with fewer than
            ' six parts fills only the controls it has values for.
            For i = 3 To StrKeyWrdArr.Length - 1
                Select Case i
                    Case 3
                        Me.HDNIBTNo.Value = StrKeyWrdArr(3).ToString

                    Case 4
                        Me.TXTFASTxnID.Text = StrKeyWrdArr(4).ToString

                    Case 5
                        Me.LBLBusnDt.Text = StrKeyWrdArr(5).ToString

                End Select
            Next

            If StrKeyWrdArr.Length > 2 Then
                Dim StrTmp As String = StrKeyWrdArr(2)
                ' Index 2 holds the toolbar mode: "C" is shown as "M", an empty part as "Z", and
                ' any other value is used unchanged.
                Select Case StrTmp
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = StrKeyWrdArr(2)
                End Select

                If Session("PRIMARYKEY") Is Nothing = False Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                ' Cleared whether or not it was set, so a primary key handed over in the session
                ' is applied at most once.
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function

    Public Function FnAsgnSessionVar()
        Try
            'Saving the Action to be performed to the Session - which can be referred for future use
            '-> If the value is New set the Action as G - to refer the New Mode of Operation.
            If ViewState("OprtnTagTemp") <> Nothing Then
                If Left(ViewState("OprtnTagTemp"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                    '-> If the Value is not new set the value which we recived from OM.
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                    '-> If the Value is not new set the value which we recived from OM.
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1)
                End If
            End If

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Return the Keyword available in the Session Variable
    '''' </summary>
    '''' <remarks></remarks>
    Public Function FnRetSessionVar()
        Try
            'This Function retunrs the Value s stored in the SessionVar -> which is stored at the time of linking of pages
            '-> This Value is moved to the Toolbar Character
            '-> for Disabling the Update and Save Button in case of Verification

            'Assigning the Session Value -> of the previose page to Toolbar.value
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)

            FnAssignToDataset()

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Call the OM for saving the records
    '''' </summary>
    '''' <remarks></remarks>
    Public Function FnSaveValues()
        Try

            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()
            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ' FnSetToDB must return at least two elements. Index 1 is parsed back into ColnEntVar
            ' and dsFlds, and index 0 is returned to the caller. FnExecuteTask runs only after
            ' that parse.
            strArr = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

    '' <Summary>
    '' Calls the OM to Return the Records From the Database
    '''  </Summary>

    Public Function FnRetValues() As String
        Try
            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()
            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            ' FnRetValues, FnGetUnauthorised, FnGetHistoryValues and FnGetDraftValues all make
            ' this same FnFetchFrmDB call. Nothing in these methods tells them apart, so the
            ' request built from ColnEntVar and dsFlds must already select which records come
            ' back.
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Calls the OM to Return the 1 unauthorised Record From the Database
    '''' </summary>
    '''' <returns></returns>
    Public Function FnGetUnauthorised() As String
        Try

            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()
            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Calls the OM to Return the History Records From the Database
    '''' </summary>
    '''' <returns></returns>
    Public Function FnGetHistoryValues() As String
        Try

            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()

            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Calls the OM to Return the 1 Draft Record From the Database
    '''' </summary>
    '''' <returns></returns>
    Public Function FnGetDraftValues() As String
        Try

            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()
            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strArr = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

    '''' <summary>
    '''' Calls the OM to Delete the Record From the Database
    '''' </summary>
    '''' <returns></returns>
    Public Function FnDeleteValues() As String
        Try

            Dim strArr() As String
            Dim Strval As String
            FnAssignToDataset()
            'Code Added on 28/05/2010
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, False)
            strArr = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strArr(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            Strval = strArr(0)

            FnExecuteTask(False)

            Return Strval

        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
