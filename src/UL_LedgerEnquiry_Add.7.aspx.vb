' This partial page class turns checkbox states into "Y"/"N" flags and back, cleans values read
' from the database, and restores key fields and the toolbar action from a delimited key string
' kept in Session. It also rebuilds dropdowns from lists returned by objOMan and builds client
' script that sets control properties from rows of TBLOMTASK. Each database function runs the same
' sequence: FnAssignToDataset, stamp evDateTime, send ColnEntVar and dsFlds as XML to objOMan,
' then read the reply back into the same objects. State is shared through ViewState keys
' (IsChildPage, FocusToCtrl, OMTaskGroup, DynTlBar, OprtnTagTemp), Session keys and the ToolTxt
' hidden field.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Net.Mail
Imports System.Xml
Imports System.Math
Imports System.Web.HttpServerUtility
Imports System.Web.Mail
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports WELNONO.FAS.OM
Imports System.Data.OleDb

Namespace WELNONO
Partial Public Class UL_LedgerEnquiry_Add
    Inherits System.Web.UI.Page


#Region "Global Declarations"

#End Region

#Region "Common Functions"

    ''' <summary>
    ''' Returns "Y" when the control's Checked property is True and "N" otherwise. Ctrl is
    ''' late-bound, so an object without a Checked property fails at run time and the exception is
    ''' rethrown.
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If

        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Reverses FnRtnBlnValue. Only the exact text "Y" checks the control; any other value,
    ''' including "y" or an empty string, clears it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If

        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Cleans a field value for display. DBNull becomes "" for String and 0 for the Int16, Int32,
    ''' Int64 and Double type names, which are trimmed and matched without regard to case. All CR
    ''' and LF characters are then removed and the result is trimmed. Example: "A" &amp; vbCrLf
    ''' &amp; " B " becomes "A B".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)

        Try

            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
                Case UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select

            ' The CType to String also turns the 0 set above into "0", so callers always get text
            ' back.
            strValue = Replace(CType(strValue, String), vbCrLf, "")
            strValue = Replace(CType(strValue, String), vbCr, "")
            strValue = Replace(CType(strValue, String), vbLf, "")

            Return Trim(strValue)
        Catch ex As Exception
            Throw

        End Try

    End Function

    ''' <summary>
    ''' Reads the CHILD query-string flag. An absent flag or "NO" gives False and "YES" gives True.
    ''' Any other value leaves IsChildPage unchanged. The result is kept in ViewState so later
    ''' postbacks can read it.
    ''' </summary>
    Private Function FnVerifyChildPage()

        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            ElseIf Request.QueryString("CHILD") = "YES" Then
                IsChildPage = True
            ElseIf Request.QueryString("CHILD") = "NO" Then
                IsChildPage = False
            End If

            ViewState("IsChildPage") = IsChildPage

        Catch ex As Exception
            Throw
        End Try

    End Function

    Private Function FnGetItAction()

        Try

            ' The value FnRetPageHdnVal returns for index 2 prefixes the Session keys, so each
            ' page instance reads its own PrntTlBarAXN and CALLED entries.
            Dim StrPageQryStrVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(StrPageQryStrVal & "PrntTlBarAXN") Is Nothing Then
                ' Both Session entries must exist. Only then is the parent's toolbar action copied
                ' into evOprtnTag and the CALLED key string replayed into the controls.
                If Not Session(StrPageQryStrVal & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrPageQryStrVal & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrPageQryStrVal & "CALLED"))
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Builds one client call FnTaskGroupsProp(id, enable, visible, readonly, rowhide, clearctl)
    ''' per TBLOMTASK row whose CTLID is not empty, with the flag values lower-cased and each call
    ''' ending in a line break. Example: CTLID "TXTBrID", ENABLE "N", VISIBLE "Y", others empty
    ''' gives FnTaskGroupsProp('TXTBrID','n','y','','','').
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String

        Try

            Dim IntCtr As Integer
            Dim StrScript As String
            Dim StrFlds As String
            Dim StrCtrlId As String
            Dim StrFocusID As String
            Dim StrEnabled As String
            Dim StrVisible As String
            Dim StrRowHide As String
            Dim StrReadOnly As String
            Dim StrClearCtl As String

            For IntCtr = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1

                Dim DRFields As DataRow = dsFlds.Tables("TBLOMTASK").Rows.Item(IntCtr)

                StrFlds = ""
                StrCtrlId = Trim(FnChkDBNull(DRFields("CTLID"), "String"))
                StrEnabled = LCase(Trim(FnChkDBNull(DRFields("ENABLE"), "String")))
                StrVisible = LCase(Trim(FnChkDBNull(DRFields("VISIBLE"), "String")))
                StrReadOnly = LCase(Trim(FnChkDBNull(DRFields("READONLY"), "String")))
                StrRowHide = LCase(Trim(FnChkDBNull(DRFields("ROWHIDE"), "String")))
                StrClearCtl = LCase(Trim(FnChkDBNull(DRFields("CLEARCTL"), "String")))

                StrFocusID = Trim(FnChkDBNull(DRFields("FOCUSTOCTRL"), "String"))


                If Not StrCtrlId = "" Then
                    StrScript = StrScript & "FnTaskGroupsProp('" & StrCtrlId & "','" & StrEnabled & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf

                    ' When several rows name a focus control, each one overwrites ViewState and
                    ' calls SetFocus again, so the last such row wins. A row with an empty CTLID
                    ' is skipped, including its focus value.
                    If Not StrFocusID = "" Then
                        ViewState("FocusToCtrl") = StrFocusID
                        SetFocus(StrFocusID)
                    End If


                End If
                DRFields = Nothing
            Next

            ' StrScript starts as Nothing, so with no qualifying rows this returns Nothing. In VB
            ' that compares equal to "", so FnGetOMTaskGroup registers nothing.
            Return StrScript
        Catch ex As Exception
            Throw

        End Try

    End Function

    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try

            Dim StrScript As String = FnOMTaskGroupsProp(dsFlds)

            If Not StrScript = "" Then

                ' Both branches store the script in ViewState("OMTaskGroup"). The Boolean passed
                ' to ProcRegStartOMTask is True only when a startup script with key "OMTask" is
                ' already registered.
                If IsStartupScriptRegistered("OMTask") = False Then
                    ViewState("OMTaskGroup") = StrScript
                    ProcRegStartOMTask(StrScript, False)
                Else
                    ViewState("OMTaskGroup") = StrScript
                    ProcRegStartOMTask(StrScript, True)
                End If
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sets the PageCtlCaption of the DETAIL/Table entry whose PageCtlName equals StrName to
    ''' ResValue. xmlDoc is changed in place. Only the first matching Table and its first caption
    ''' node are updated. The function returns ResValue when a caption was written and strCaptn
    ''' otherwise.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Try
            Dim Isfnd As Boolean = False
            Dim Strxpath As String
            Dim xmlNode As XmlNode
            Dim xmlNodeList As XmlNodeList

            ' In VB an empty string equals Nothing, so an empty ResValue also skips the lookup and
            ' returns strCaptn unchanged.
            If Not ResValue = Nothing Then

                Strxpath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlNode = xmlDoc.SelectSingleNode(Strxpath)

                If Not IsNothing(xmlNode) Then
                    xmlNodeList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNodeList.Count > 0 Then
                        xmlNodeList.Item(0).InnerText = ResValue
                        Isfnd = True
                    End If
                End If

            End If

            If Isfnd = True Then
                Return ResValue
            Else
                Return strCaptn
            End If

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnAssgnSessValFrmOM()

        Try
            Dim ArrSessVals() As String
            Dim ArrItemVals() As String
            ' evOMSessionValue holds comma-separated "key|value" entries that are copied into
            ' Session. Example: "A|1,,B|2" sets Session("A") = "1" and Session("B") = "2", and the
            ' empty entry in the middle is skipped.
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                ArrSessVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")

                For IntCtr As Integer = 0 To ArrSessVals.Length - 1
                    If Not ArrSessVals(IntCtr) = "" Then

                        ReDim ArrItemVals(2)
                        ' The Split result replaces the array from the ReDim. An entry without
                        ' "|" is skipped. Text after a second "|" is
                        ' dropped.
                        ArrItemVals = FnSplit(ArrSessVals(IntCtr), "|")

                        ' An entry with an empty key, such as "|5", is ignored, so no Session
                        ' entry is created under "".
                        If ArrItemVals.Length > 1 AndAlso Not ArrItemVals(0) = "" Then
                            Session(ArrItemVals(0)) = ArrItemVals(1)
                        End If

                    End If
                Next
            End If

        Catch ex As Exception
            Throw

        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()

        Try
            Return Split(Value, Splitter)

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Runs the refresh for one control. Only CBOOption is handled, refilled from the "OPT" list;
    ''' any other ID does nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOOption"
                    FnFillcombo(CBOOption, "OPT")

            End Select
        Catch ex As Exception
            Throw
        End Try

    End Function

    'The below function used for the retension of the tool bar after rebind
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)

        Try
            If IsFrmErrMsg = False Then
                ' Normal path: the hidden field holds "action#...". If its first segment differs
                ' from the current ToolTxt action, the value is moved into ViewState("DynTlBar")
                ' and the field is cleared. Example: "M#x" with ToolTxt "A" is saved and cleared.
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim ArrDynToolBarActn() As String
                    ArrDynToolBarActn = Split(HdnDynTlBrChange.Value, "#")

                    If Not ArrDynToolBarActn(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' Error-message path, the reverse of the above. A saved value whose first segment
                ' matches the current action is put back into the hidden field, and ViewState is
                ' emptied so it is restored only once. A missing ViewState value equals "" in VB,
                ' so that case is skipped.
                If ViewState("DynTlBar") <> "" Then
                    Dim ArrDynToolBarActn() As String
                    ArrDynToolBarActn = Split(ViewState("DynTlBar"), "#")

                    If ArrDynToolBarActn(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds a dropdown. It asks objOMan.FnRtnListItem for the list named by strPurpose, using
    ''' the current entity XML, and turns the reply into a DataSet. A blank "&lt;Select&gt;" item
    ''' goes first. Column 0 is the text, and column 1 is the value when the table has it; otherwise
    ''' column 0 is used for both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try

            Dim dsFields As DataSet
            Dim StrSelectedtext As String = "<Select>"
            Dim StrSelectedVal As String = ""
            Dim IntCtr As Integer
            Dim IntRowCount As Integer
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            dsFields = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            ' The previous selection is captured before Items.Clear so it can be selected again
            ' afterwards.
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrSelectedtext = ctrlName.SelectedItem.Text
                StrSelectedVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsFields.Tables.Count > 0 Then
                Dim tblHelp As DataTable
                tblHelp = dsFields.Tables(0)
                If tblHelp.Rows.Count > 0 Then
                    For IntCtr = 0 To tblHelp.Rows.Count - 1
                        If tblHelp.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(tblHelp.Rows(IntCtr).Item(0), tblHelp.Rows(IntCtr).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(tblHelp.Rows(IntCtr).Item(0), tblHelp.Rows(IntCtr).Item(0)))
                        End If
                    Next
                End If
                tblHelp = Nothing
            End If
            ' FindByValue returns Nothing when the old value is no longer in the list. In that
            ' case no item is marked selected, and the DropDownList shows the first item,
            ' "<Select>".
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrSelectedVal, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(StrSelectedVal, "String")).Selected = True

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Splits the key string on StrSeperator. Segments 3 to 10 fill CBOOption, TXTBrID,
    ''' TXTOprtngBrID, TXTPrdID, TXTGLHeadID, TXTAcctID, TTDValDt and TTDAvalDt in that order.
    ''' Segments 0 and 1 are not read, and any beyond 10 are ignored. A shorter string fills only
    ''' the fields it reaches.
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try

            Dim IntCtr As Integer
            Dim KeyWordVal() As String
            KeyWordVal = Split(KeyWords, StrSeperator)


            Dim chk As String
            For IntCtr = 3 To KeyWordVal.Length - 1
                Select Case IntCtr
                    Case 3
                        ' CBOOption must already hold an item with this value. Otherwise
                        ' FindByValue returns Nothing and the Selected assignment throws, and the
                        ' exception is rethrown.
                        CBOOption.Items.FindByValue(KeyWordVal(3).ToString).Selected = True
                    Case 4
                        TXTBrID.Text = KeyWordVal(4).ToString
                    Case 5
                        TXTOprtngBrID.Text = KeyWordVal(5).ToString
                    Case 6
                        TXTPrdID.Text = KeyWordVal(6).ToString
                    Case 7
                        TXTGLHeadID.Text = KeyWordVal(7).ToString
                    Case 8
                        TXTAcctID.Text = KeyWordVal(8).ToString
                    Case 9
                        TTDValDt.Text = KeyWordVal(9).ToString
                    Case 10
                        TTDAvalDt.Text = KeyWordVal(10).ToString
                End Select
            Next


            If KeyWordVal.Length > 2 Then
                chk = KeyWordVal(2)
                ' Segment 2 is the action. "C" is kept in ToolTxt but the toolbar runs as "M". An
                ' empty action becomes "Z". Any other value runs as given. Example: segments (p,
                ' q, "", "X") select "X" in CBOOption and call FnToolbarActions("Z", True).
                Select Case chk
                    Case "C"
                        ToolTxt.Value = KeyWordVal(2)
                        FnToolbarActions("M", True)
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = KeyWordVal(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three segments the action is set to "Z" without calling FnToolbarActions.
                ToolTxt.Value = "Z"
            End If

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Stores the first letter of the operation tag in Session("ParentPgAction"), mapping "G" to
    ''' "N". Example: "GX" gives "N" and "M1" gives "M". FnRetSessionVar reads this entry back.
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            ' An empty ViewState("OprtnTagTemp") also equals Nothing here, so evOprtnTag is used
            ' instead.
            If ViewState("OprtnTagTemp") <> Nothing Then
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
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Reverses FnAsgnSessionVar. The stored letter goes back into ToolTxt and evOprtnTag before
    ''' FnAssignToDataset runs.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            ToolTxt.Value = Session("ParentPgAction")
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            Call FnAssignToDataset()
        Catch ex As Exception
            Throw
        End Try
    End Function


#End Region

#Region "Database Functions"

    'Save function for the values to be saved
    Public Function FnSaveValues()

        Try

            Dim ArrOMRetSt() As String

            ' FnAssignToDataset runs before the timestamp and the XML build, so the message sent
            ' to objOMan is built from the refreshed ColnEntVar and dsFlds.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Element 1 of the returned array is XML that FuncGetXMLString parses back into
            ' ColnEntVar and dsFlds. Element 0 becomes the return value. A reply with fewer than
            ' two elements makes the index throw, and the exception is rethrown.
            ArrOMRetSt = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            ' Assigning to the function name sets the result. With no As clause, FnSaveValues
            ' returns Object.
            FnSaveValues = ArrOMRetSt(0)
            ' FnExecuteTask(False) runs last, after the reply has been written back into the
            ' dataset.
            FnExecuteTask(False)


        Catch ex As Exception
            Throw
        End Try

    End Function

    'Return function for the values to be Retrived
    Public Function FnRetValues() As String

        Try

            Dim ArrOMRetSt() As String

            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' FnRetValues, FnGetUnauthorised, FnGetHistoryValues and FnGetDraftValues have
            ' identical bodies and call FnFetchFrmDB with the same arguments. What comes back
            ' depends only on the dataset contents at the time of the call.
            ArrOMRetSt = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = ArrOMRetSt(0)
            FnExecuteTask(False)

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function FnGetUnauthorised() As String
        Try

            Dim ArrOMRetSt() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrOMRetSt = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = ArrOMRetSt(0)
            FnExecuteTask(False)

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function FnGetHistoryValues() As String
        Try

            Dim ArrOMRetSt() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrOMRetSt = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = ArrOMRetSt(0)
            FnExecuteTask(False)

        Catch ex As Exception
            Throw
        End Try

    End Function

    Public Function FnGetDraftValues() As String
        Try

            Dim ArrOMRetSt() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ArrOMRetSt = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = ArrOMRetSt(0)
            FnExecuteTask(False)

        Catch ex As Exception
            Throw
        End Try

    End Function

    'Delete function for the values to be deleted
    Public Function FnDeleteValues() As String

        Try

            Dim ArrOMRetSt() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            ' Same sequence as the other database functions, but the message goes to
            ' FnDeleteFrmDB, and its status string is returned once the reply has been read back.
            ArrOMRetSt = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ArrOMRetSt(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = ArrOMRetSt(0)
            FnExecuteTask(False)

        Catch ex As Exception
            Throw
        End Try

    End Function

#End Region


End Class
End Namespace
