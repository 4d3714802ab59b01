' Code-behind for a bulk miscellaneous-transaction entry page, holding helpers that keep screen
' state across postbacks and pass data to a backend object manager. Query-string values are packed
' into a pipe-joined hidden field, and later steps read the screen code from it. Values from other
' screens arrive through Session as delimited strings and are split into key fields, the toolbar
' mode and session keys. The six data methods each copy page values into dsFlds, stamp evDateTime,
' send dsFlds as XML to objOMan, merge the reply back into dsFlds and then call
' FnExecuteTask(False).
#Region "Imports"
Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls
Imports System.Web.Mail
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Configuration.ConfigurationManager
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System.Web.HttpContext
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports Yantra.MetaDataRepository
Imports Yantra.Core.SessionCache
Imports System.Web.Script.Serialization

Imports TTModules.DAL_FAS
Imports TTModules.OM_FAS
#End Region


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_bulk
    Inherits System.Web.UI.Page

    'This Function assigns session varibales values  
#Region "InitScrSessions"
    Private Function FnInitScrSessions() As Object
        Try
            ' The old value is saved first because the next assignment overwrites the hidden
            ' field, and every fallback must read the previous postback's segments from this copy.
            Dim strHdnVal As String = HdnPageQryStrVal.Value
            ' A missing query-string key returns Nothing, which VB's string comparison treats as
            ' equal to "", so an absent key also falls back to the saved segment.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strHdnVal, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value &= Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strHdnVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                ' No pipe follows the last segment, so the field always holds four segments,
                ' "MID|SCR|MPT|ACR". For example, with an old value of "A|B|C|D" and only SCR=X in
                ' the query string, the result is "A|X|C|D".
                HdnPageQryStrVal.Value &= Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value &= FnRetPageHdnVal(strHdnVal, 4)
            End If
            ' HdnStrTag is overwritten only when the fourth segment is non-empty; otherwise it
            ' keeps its earlier value.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Function to Get RadioButton Control Value in Y and N"
    ''' <summary>
    ''' Ctrl is late-bound, so any control exposing Checked works. A control without that property
    ''' throws at run time, and the Catch rethrows it.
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
#End Region

#Region "Function to Set RadioButton Control Value in Y and N"
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String) As Object
        Try
            ' Any value other than "Y", including "" or Nothing, clears the check.
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "CheckDBNull"
    ''' <summary>
    ''' DBNull becomes "" when the type name is "String" and 0 when it is one of the four numeric
    ''' names. The name is trimmed and compared in upper case. Line breaks are then removed and the
    ''' value is trimmed, so callers get text back: a numeric DBNull returns "0", and " a" &amp;
    ''' vbCrLf &amp; "b " returns "ab".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue As Object, ByVal StrType As Object) As Object
        Try
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) Then
                        strValue = 0
                    End If
            End Select
            ' The CR+LF pair is removed before lone CR and LF.
            strValue = Replace(strValue, vbCrLf, "")
            strValue = Replace(strValue, vbCr, "")
            strValue = Replace(strValue, vbLf, "")
            Return Trim(strValue)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "FnVerifyChildPage"
    ''' <summary>
    ''' A missing CHILD key gives False, and "YES" or "NO" set the flag. Any other value leaves
    ''' IsChildPage unchanged. The result is stored in ViewState so later postbacks can read it.
    ''' </summary>
    Private Function FnVerifyChildPage() As Object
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
#End Region

#Region "FnGetItAction"
    Private Function FnGetItAction() As Object
        Try
            ' The screen code is the second segment of HdnPageQryStrVal, so FnInitScrSessions must
            ' run before this method. The session keys are prefixed with that code. Nothing
            ' happens unless both PrntTlBarAXN and CALLED exist, and the toolbar action is written
            ' to evOprtnTag before the CALLED string is parsed.
            Dim strScreen As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strScreen & "PrntTlBarAXN") Is Nothing Then
                If Not Session(strScreen & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(strScreen & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(strScreen & "CALLED"))
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "FnOMTaskGroupsProp"
    ''' <summary>
    ''' Builds client script with one FnTaskGroupsProp call per TBLOMTASK row that has a CTLID. The
    ''' flag columns are lower-cased, but the control IDs are not. For example, a row with CTLID
    ''' "TXTA", ENABLE "Y" and other columns empty yields FnTaskGroupsProp('TXTA','y','','','','').
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim strTaskScript As String
        Try
            Dim intRowCnt As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim intCnt As Integer
            Dim strClearCtl, strCtlID, strEnable, strFocusCtl, strReadOnly, strRowHide, strVisible As String
            For intCnt = 0 To intRowCnt
                Dim drRow As DataRow = dsFlds.Tables("TBLOMTASK").Rows(intCnt)
                strCtlID = ""
                strCtlID = Trim(FnChkDBNull(drRow("CTLID"), "String"))
                strEnable = LCase(Trim(FnChkDBNull(drRow("ENABLE"), "String")))
                strVisible = LCase(Trim(FnChkDBNull(drRow("VISIBLE"), "String")))
                strReadOnly = LCase(Trim(FnChkDBNull(drRow("READONLY"), "String")))
                strRowHide = LCase(Trim(FnChkDBNull(drRow("ROWHIDE"), "String")))
                strClearCtl = LCase(Trim(FnChkDBNull(drRow("CLEARCTL"), "String")))
                strFocusCtl = Trim(FnChkDBNull(drRow("FOCUSTOCTRL"), "String"))
                ' Rows with an empty CTLID are skipped completely, including their focus column.
                ' If no row qualifies, strTaskScript is never assigned and Nothing is returned.
                If strCtlID <> "" Then
                    strTaskScript &= "FnTaskGroupsProp('" & strCtlID & "','" & strEnable & "','" & strVisible & "','" & strReadOnly & "','" & strRowHide & "','" & strClearCtl & "')" & vbCrLf
                    If strFocusCtl <> "" Then
                        ' When several rows name a focus control, each one calls SetFocus, and the
                        ' last one is the value left in ViewState.
                        ViewState("FocusToCtrl") = strFocusCtl
                        SetFocus(strFocusCtl)
                    End If
                End If
                drRow = Nothing
            Next
            Return strTaskScript
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "FnGetOMTaskGroup"
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet) As Object
        Try
            Dim strOMTask As String = FnOMTaskGroupsProp(dsFlds)
            ' A Nothing result from FnOMTaskGroupsProp compares equal to "", so no script is
            ' stored. In both branches the script is kept in ViewState. The second argument tells
            ' ProcRegStartOMTask whether the "OMTask" startup script is already registered.
            If strOMTask <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, False)
                Else
                    ViewState("OMTaskGroup") = strOMTask
                    ProcRegStartOMTask(strOMTask, True)
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region


#Region "FnAsgnCaptn"
    ''' <summary>
    ''' Works only when ResValue is non-empty, because "" also compares equal to Nothing. It finds
    ''' the first DETAIL/Table whose PageCtlName equals StrName and overwrites that row's first
    ''' PageCtlCaption inside xmlDoc. For example, with StrName "LBLX" and ResValue "Amount", the
    ''' caption becomes "Amount" and "Amount" is returned. If there is no match, strCaptn comes back
    ''' unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim blnFound As Boolean
        Dim xmlCaptnNodes As XmlNodeList
        Dim xmlCtlNode As XmlNode
        Try
            blnFound = False
            Dim strXPath As String
            If ResValue <> Nothing Then
                strXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                xmlCtlNode = xmlDoc.SelectSingleNode(strXPath)
                If Not IsNothing(xmlCtlNode) Then
                    xmlCaptnNodes = xmlCtlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlCaptnNodes.Count > 0 Then
                        xmlCaptnNodes.Item(0).InnerText = ResValue
                        blnFound = True
                    End If
                End If
            End If
            If blnFound Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

    'This Function is used to Split Values passed inthe SeesionVariable from Other Screen
#Region "Function to Split the Values passed inthe SeesionVariable from Other Screen"
    ''' <summary>
    ''' Split Values
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FnAssgnSessValFrmOM() As Object
        ' evOMSessionValue holds comma-separated "key|value" pairs, and each pair is copied into
        ' Session. For example, "A|1,,B|2|x" sets Session("A")="1", skips the empty entry and sets
        ' Session("B")="2"; extra segments are ignored. Entries with no pipe or with an empty key
        ' are ignored.
        Try
            Dim intCnt, intUBound As Integer
            Dim strSessVals(), strSessPair() As String
            If FnRtnColValue("evOMSessionValue") <> "" Then
                strSessVals = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                intUBound = strSessVals.Length - 1
                For intCnt = 0 To intUBound
                    If strSessVals(intCnt) <> "" Then
                        ReDim strSessPair(2)
                        strSessPair = FnSplit(strSessVals(intCnt), "|")
                        If strSessPair.Length > 1 AndAlso strSessPair(0) <> "" Then
                            Session(strSessPair(0)) = strSessPair(1)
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
#End Region

#Region "FnCtlSpecTasks"
    ''' <summary>
    ''' Maps a control ID to the purpose code used to refill its list. IDs not listed here do
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String) As Object
        Try
            Select Case CtlID
                Case "CBOTxnType"
                    FnFillcombo(CBOTxnType, "TXNTYP")
                Case "CBOTxnCyID"
                    FnFillcombo(CBOTxnCyID, "CY")
                Case "CBOPreAdvpay"
                    FnFillcombo(CBOPreAdvpay, "PREADV")
                Case "CBOEMI"
                    FnFillcombo(CBOEMI, "EMICHANGE")
            End Select
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "FnRecModifyStatus"
    ''' <summary>
    ''' HdnDynTlBrChange holds "mode#..." text. On a normal pass, if its mode differs from the
    ''' current ToolTxt it is moved to ViewState and the field is cleared. On an error-message pass
    ''' it is restored only when the saved mode equals ToolTxt. For example, "E#x" with ToolTxt "N"
    ''' is saved, and a later error pass with ToolTxt "E" restores it.
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False) As Object
        Try
            Dim strDynTlBar(), strSavedTlBar() As String
            If Not IsFrmErrMsg Then
                If HdnDynTlBrChange.Value <> "" Then
                    strDynTlBar = Split(HdnDynTlBrChange.Value, "#")
                    If strDynTlBar(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    strSavedTlBar = Split(ViewState("DynTlBar"), "#")
                    If strSavedTlBar(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

    'This function dynamically fills the combo inthe page
#Region "Function To FillCombo Dynamically"
    ''' <summary>
    ''' 31/03/2009
    ''' Get the selectedItem Value before clearing the 
    ''' ListItem fill the ListItem from the DB
    ''' set the Previous value inthe findItem 
    ''' </summary>
    ''' <param name="ctrlName"></param>
    ''' <param name="strPurpose"></param>
    ''' <remarks></remarks>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String) As Object
        ' Refills a drop-down list from the list service for strPurpose. The list always starts
        ' with a "<Select>" item whose value is empty.
        Try
            Dim dsCombo As DataSet
            Dim intCnt, intRowCnt As Integer
            Dim strSelText As String = "<Select>"
            Dim strSelValue As String = ""
            ' evDateTime is stamped before dsFlds is serialized, so the request carries the
            ' current time formatted as date, two spaces, then time of day.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            dsCombo = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            Dim dtCombo As DataTable
            ' The current selection is read before Clear. It is selected again at the end only if
            ' the new list contains the same value; otherwise nothing is selected and the first
            ' item, "<Select>", shows.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strSelText = ctrlName.SelectedItem.Text
                strSelValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsCombo.Tables.Count > 0 Then
                dtCombo = dsCombo.Tables(0)
                If dtCombo.Rows.Count > 0 Then
                    intRowCnt = dtCombo.Rows.Count - 1
                    For intCnt = 0 To intRowCnt
                        ' With two or more columns, the first column is the text and the second is
                        ' the value. A single column supplies both.
                        If dtCombo.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(dtCombo.Rows(intCnt)(0), dtCombo.Rows(intCnt)(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(dtCombo.Rows(intCnt)(0), dtCombo.Rows(intCnt)(0)))
                        End If
                    Next
                End If
                dtCombo = Nothing
            End If
            Dim itmSel As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strSelValue, "String"))
            If Not IsNothing(itmSel) Then
                itmSel.Selected = True
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region 'End of Function FnFillcombo

    'Description: This function is used keep the desired key values passed from the From Search,patter search etx
#Region "Function for Retuns Session Key Column Values"
    ''' <summary>
    ''' KeyWords is split on StrSeperator. Index 2 sets the toolbar mode, and indices 3, 4 and 5
    ''' fill HDNIBTNo, TXTFASTxnID and LBLBusnDt. Higher indices are ignored, and missing ones leave
    ''' their controls untouched. For example, the parts a,b,C,77,T1 give HDNIBTNo "77", TXTFASTxnID
    ''' "T1" and mode "M".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String) As Object
        Dim intCnt, intUBound As Integer
        Dim strKeyVals() As String
        Try
            strKeyVals = Split(KeyWords, StrSeperator)
            intUBound = strKeyVals.Length - 1
            For intCnt = 3 To intUBound
                Select Case intCnt
                    Case 3
                        HDNIBTNo.Value = strKeyVals(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = strKeyVals(4).ToString()
                    Case 5
                        LBLBusnDt.Text = strKeyVals(5).ToString()
                End Select
            Next
            If strKeyVals.Length > 2 Then
                Select Case strKeyVals(2)
                    Case "C"
                        ToolTxt.Value = "M"
                    Case ""
                        ToolTxt.Value = "Z"
                    Case Else
                        ToolTxt.Value = strKeyVals(2)
                End Select
                ' PRIMARYKEY is consumed once: it is cleared whether or not it was present, so a
                ' later call cannot reuse a stale key.
                If Not Session("PRIMARYKEY") Is Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ' Input with fewer than two separators falls back to mode "Z".
                ToolTxt.Value = "Z"
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region  '** END OF Function ProcRetKeyFldValFrmSes

#Region "AssignSessVar"
    ''' <summary>
    ''' Sets ParentPgAction to the first character of OprtnTagTemp, or of evOprtnTag when
    ''' OprtnTagTemp is empty, with "G" mapped to "N". For example, "GEN" gives "N" and "EDIT" gives
    ''' "E".
    ''' </summary>
    Public Function FnAsgnSessionVar() As Object
        Try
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
#End Region


#Region "RetSessVar"
    ''' <summary>
    ''' Reverses FnAsgnSessionVar: the mode is read back from ParentPgAction unless screen type "V"
    ''' forces "V". It is written to evOprtnTag before FnAssignToDataset runs.
    ''' </summary>
    Public Function FnRetSessionVar() As Object
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "Procedure For adding values to Datasets for server side operations"
#End Region

#Region "Region for Common Function for Operational Tasks like View,Add,Edit,Fetch etc"
    ''' <summary>
    ''' Element 0 of the backend reply is returned. Element 1 is XML that is merged back into
    ''' dsFlds, with errors going to StrRtnErrMsg. FnExecuteTask(False) runs only after dsFlds has
    ''' been refreshed, and any exception propagates.
    ''' </summary>
    Public Function FnSaveValues() As Object
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has the same sequence as FnSaveValues, but reads through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The code matches FnRetValues. What comes back can differ only by the values already in
    ''' dsFlds and its columns when this is called.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The code matches FnRetValues. Any difference in the result comes from the state of dsFlds
    ''' set before the call.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The code matches FnRetValues, with the result depending on the values placed in dsFlds
    ''' beforehand.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has the same sequence as FnSaveValues, but sends the serialized dsFlds to FnDeleteFrmDB.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            Dim strRtnVals() As String
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            strRtnVals = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(strRtnVals(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = strRtnVals(0)
            FnExecuteTask(False)
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region


End Class
End Namespace
