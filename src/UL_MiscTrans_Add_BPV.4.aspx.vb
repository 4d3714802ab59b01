' Code-behind helpers for a transaction entry page. They rebuild a pipe-joined hidden value from
' the query string, fill two drop-down lists, turn check boxes into "Y"/"N" codes and back, and
' emit client script that sets per-control flags read from a dataset table. Toolbar action codes
' move between the query string, Session, ViewState and hidden fields; FnInitScrSessions has to
' run before FnGetItAction, which reads the screen code at position 2 of HdnPageQryStrVal. The six
' data routines share one sequence: FnAssignToDataset, stamp evDateTime, serialize ColnEntVar and
' dsFlds to XML for an objOMan call, pass ReturnVal(1) back through FuncGetXMLString, return
' ReturnVal(0) and call FnExecuteTask(False).
Imports System.Xml
Imports TTDateWeb.DCWD
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW.FRW
Imports WELNONO.FAS.OM
Imports System.Web

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Rebuilds HdnPageQryStrVal as MID|SCR|MPT|ACR. Each part comes from the query string when
    ''' present and otherwise from FnRetPageHdnVal on the value posted back. Example: MID=7, SCR=AB,
    ''' MPT=C and ACR=XY| give "7|AB|C|XY|". Always returns Nothing.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            ' The old value is captured before the field is overwritten, because every fallback
            ' below must read the previous post's string, not the partly rebuilt one.
            Dim PageQSVAl As String
            PageQSVAl = HdnPageQryStrVal.Value
            ' A missing key returns Nothing, and VB string comparison treats Nothing as equal to
            ' "", so absent and empty keys both take the fallback branch.
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(PageQSVAl, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PageQSVAl, 2) & "|"
            End If
            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PageQSVAl, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR") 'No pipe symbol(|) is added, as the acronym value contains a pipe at the end.
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(PageQSVAl, 4)
            End If
            ' HdnStrTag is only overwritten when position 4 is non-empty, so an empty acronym
            ' keeps its earlier tag.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch
            ' A bare Throw re-raises the exception unchanged; every routine here uses this
            ' pattern, so all errors reach the caller.
            Throw
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The parameter is late bound, so any object with a Checked property works and others fail at
    ''' run time. Checked gives "Y", unchecked gives "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl) As String
        Try
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only an exact, case-sensitive "Y" checks the control; "y", "" and every other value uncheck
    ''' it.
    ''' </summary>
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            If CtrlValue = "Y" Then
                Ctrl.Checked = True
            Else
                Ctrl.Checked = False
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The type name is trimmed and upper-cased, so "int32" and " Int32 " both match. DBNull
    ''' becomes "" for String and 0 for the four numeric names; the result is always trimmed text,
    ''' so DBNull with "Double" returns "0".
    ''' </summary>
    Public Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try
            StrType = UCase(Trim(CType(StrType, String)))
            If StrType = UCase("String") Then
                If IsDBNull(strValue) = True Then
                    strValue = ""
                End If
            ElseIf StrType = UCase("Int16") Or StrType = UCase("Int32") Or StrType = UCase("Int64") Or StrType = UCase("Double") Then
                If IsDBNull(strValue) = True Then
                    strValue = 0
                End If
            End If
            ' Every CR and LF character is removed, not only trailing ones; " a\r\nb " comes back
            ' as "ab".
            strValue = Replace(strValue, ControlChars.CrLf, "")
            strValue = Replace(strValue, ControlChars.Cr, "")
            strValue = Replace(strValue, ControlChars.Lf, "")
            Return Trim(CType(strValue, String))
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' CHILD absent gives False, "YES" gives True and "NO" gives False. Any other value leaves
    ''' IsChildPage as it was. The result is kept in ViewState for later posts.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                IsChildPage = False
            Else
                If Request.QueryString("CHILD") = "YES" Then
                    IsChildPage = True
                ElseIf Request.QueryString("CHILD") = "NO" Then
                    IsChildPage = False
                End If
            End If
            ViewState("IsChildPage") = IsChildPage
        Catch
            Throw
        End Try
    End Function

    Private Function FnGetItAction() 'Pass The Paernt Toolbar Action With  Value Of ACTION Key
        Try
            Dim StParnt As String
            ' The screen code at position 2 prefixes the Session keys, so several screens can keep
            ' separate parent actions at once.
            StParnt = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StParnt & "PrntTlBarAXN") Is Nothing = False Then
                ' The parent action is applied only when both <screen>PrntTlBarAXN and
                ' <screen>CALLED exist. CALLED is then parsed by ProcRetKeyFldValFrmSes, which
                ' sets ToolTxt and the key fields.
                If Session(StParnt & "CALLED") Is Nothing = False Then
                    FnChangeColValues("evOprtnTag", CStr(Session(StParnt & "PrntTlBarAXN")), False) ' Pass Toolbar Action Based On Hidden Value Recd From Parent
                    ProcRetKeyFldValFrmSes(CStr(Session(StParnt & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Emits one FnTaskGroupsProp call per TBLOMTASK row, separated by newlines. Example:
    ''' CTLID=TXTA, ENABLE=N, VISIBLE=Y, READONLY and ROWHIDE empty, CLEARCTL=Y yield
    ''' FnTaskGroupsProp('TXTA','n','y','','','y'). The flags are lower-cased but the control id
    ''' keeps its case.
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Try
            Dim ClntSideScrpt As String
            For intLoopCtr As Integer = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dRow As DataRow
                Dim ClearCntrl As String
                Dim strCntrls As String
                Dim StrFocusCtrl As String
                dRow = dsFlds.Tables("TBLOMTASK").Rows(intLoopCtr)
                strCntrls = ""
                strCntrls = Trim(CStr(FnChkDBNull(dRow.Item("CTLID"), "String")))
                Dim StrEnable As String = LCase(Trim(CStr(FnChkDBNull(dRow.Item("ENABLE"), "String"))))
                Dim StrVisible As String = LCase(Trim(CStr(FnChkDBNull(dRow.Item("VISIBLE"), "String"))))
                Dim StrReadOnly As String = LCase(Trim(CStr(FnChkDBNull(dRow.Item("READONLY"), "String"))))
                Dim StrRowHide As String = LCase(Trim(CStr(FnChkDBNull(dRow.Item("ROWHIDE"), "String"))))
                ClearCntrl = LCase(Trim(CStr(FnChkDBNull(dRow.Item("CLEARCTL"), "String"))))
                StrFocusCtrl = Trim(CStr(FnChkDBNull(dRow.Item("FOCUSTOCTRL"), "String")))
                ' Rows with an empty CTLID are skipped completely, including any FOCUSTOCTRL they
                ' carry.
                If strCntrls <> "" Then
                    ' The function name serves as the accumulator. It starts as Nothing, which &
                    ' treats as "", and stays Nothing when no row qualifies.
                    FnOMTaskGroupsProp = FnOMTaskGroupsProp & "FnTaskGroupsProp('" & strCntrls & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & ClearCntrl & "')" & ControlChars.NewLine
                    If StrFocusCtrl <> "" Then
                        ' When several rows name a focus control, each row overwrites FocusToCtrl,
                        ' so the last qualifying row's value remains.
                        Me.ViewState("FocusToCtrl") = StrFocusCtrl 'When Ever Focus Is To Come On Hlp Button
                        SetFocus(StrFocusCtrl)
                    End If
                End If
                dRow = Nothing
            Next
            Return FnOMTaskGroupsProp
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Nothing is registered for an empty script. Both branches store the script in ViewState and
    ''' differ only in the flag passed to ProcRegStartOMTask, which is True when a startup script
    ''' keyed "OMTask" is already on the page.
    ''' </summary>
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim StrTpGrp As String
            StrTpGrp = FnOMTaskGroupsProp(dsFlds)
            If StrTpGrp <> "" Then
                If IsStartupScriptRegistered("OMTask") = False Then
                    Me.ViewState("OMTaskGroup") = StrTpGrp 'Stores Javascript
                    ProcRegStartOMTask(StrTpGrp, False)
                Else
                    Me.ViewState("OMTaskGroup") = StrTpGrp 'Stores Javascript
                    ProcRegStartOMTask(StrTpGrp, True)
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Finds the first DETAIL/Table whose PageCtlName equals StrName, writes ResValue into its
    ''' first PageCtlCaption inside xmlDoc and returns ResValue. Otherwise it returns strCaptn
    ''' unchanged.
    ''' </summary>
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        Dim Node As XmlNode
        Dim srchNode As XmlNodeList
        Dim StrXPath As String
        Dim blnFnd As Boolean
        Try
            blnFnd = False
            ' In VB, "" <> Nothing is False, so an empty ResValue skips the lookup just as Nothing
            ' does.
            If ResValue <> Nothing Then
                StrXPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                Node = xmlDoc.SelectSingleNode(StrXPath)
                If Not IsNothing(Node) Then
                    srchNode = Node.ParentNode.SelectNodes("PageCtlCaption")
                    If srchNode.Count > 0 Then
                        srchNode.Item(0).InnerText = ResValue
                        blnFnd = True
                    End If
                End If
            End If
            If blnFnd = True Then
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnAssgnSessValFrmOM() 'This Function Is Called And Checked When You Go FromAdd To View Or Something.Shall Add This Function Only On Page Which Dont Assign EncryptedSessionValue To A Controls.
        'Check "evOMSessionValue" And Set Value To OM Class Desing Sessions
        Try
            ' Expects "key|value" pairs separated by commas. "A|1,B|2" sets Session("A")="1" and
            ' Session("B")="2".
            If FnRtnColValue("evOMSessionValue") <> "" Then
                Dim SplitCols() As String
                SplitCols = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                Dim intCount As Integer
                intCount = SplitCols.Length - 1 'Decrement The Length By One As The Array Index Is (Length -1)
                For intLoop As Integer = 0 To intCount
                    If SplitCols(intLoop) <> "" Then
                        Dim PairArr(2) As String
                        PairArr = FnSplit(SplitCols(intLoop), "|")
                        ' Entries without a pipe, or with an empty key, are ignored. For "A|1|x",
                        ' only the first two parts are used, so Session("A")="1".
                        If PairArr.Length > 1 AndAlso PairArr(0) <> "" Then
                            Session(PairArr(0)) = PairArr(1)
                        End If
                    End If
                Next intLoop
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            ' VB Split never returns an empty array; an empty input yields one empty element,
            ' which the loop above skips.
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Only CBOTxnType (purpose TXNTYP) and CBOTxnCyID (purpose CY) are refilled; any other id does
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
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
            ' On a normal call, the pending dynamic toolbar value moves into ViewState when its
            ' first "#" part differs from ToolTxt. Example: "M#..." with ToolTxt "A" is stored and
            ' the hidden field is cleared.
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then 'If No Change Then Dont Save The Changes
                    Dim strTlBrArr() As String
                    strTlBrArr = Split(HdnDynTlBrChange.Value, "#")
                    If strTlBrArr(0) <> ToolTxt.Value Then
                        Me.ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = "" 'Remove The Value After Retrieval
                    End If
                End If
            Else
                ' On the error-message path the move is reversed. A missing ViewState entry
                ' compares equal to "" and is skipped, and the value is restored only when its
                ' first part matches the current ToolTxt.
                If Me.ViewState("DynTlBar") <> "" Then 'If No Change Then Dont Save The Changes
                    Dim strTlBrArr() As String
                    strTlBrArr = Split(CStr(Me.ViewState("DynTlBar")), "#")
                    If strTlBrArr(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = CStr(Me.ViewState("DynTlBar"))
                        Me.ViewState("DynTlBar") = "" 'Remove The Value After Retrieval
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim strPrevText As String = "<Select>"
            Dim strPrevValue As String = ""
            Dim dsLstItems As DataSet
            Dim rwCount As Integer
            Dim rwLoop As Integer
            Dim dtLstItems As DataTable
            ' evDateTime is the date in Global_asax.DateFormat, two spaces, then the time of day,
            ' and is refreshed before each server call.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            dsLstItems = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            ' The selection is read before Items.Clear below discards it, so the previous value
            ' can be reselected after the refill.
            If Not IsNothing(ctrlName.SelectedItem) Then
                strPrevText = ctrlName.SelectedItem.Text
                strPrevValue = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))
            If dsLstItems.Tables.Count > 0 Then
                dtLstItems = dsLstItems.Tables(0)
                If dtLstItems.Rows.Count > 0 Then
                    rwCount = dtLstItems.Rows.Count - 1
                    For rwLoop = 0 To rwCount
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column serves as both. A "<Select>" item with an empty value
                        ' always comes first.
                        If dtLstItems.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(CType(dtLstItems.Rows(rwLoop)(0), String), CType(dtLstItems.Rows(rwLoop)(1), String)))
                        Else
                            ctrlName.Items.Add(New ListItem(CType(dtLstItems.Rows(rwLoop)(0), String), CType(dtLstItems.Rows(rwLoop)(0), String)))
                        End If
                    Next
                End If
                dtLstItems = Nothing
            End If
            ' An earlier value that is not in the new list leaves the first item selected.
            If Not IsNothing(ctrlName.Items.FindByValue(CStr(FnChkDBNull(strPrevValue, "String")))) Then
                ctrlName.Items.FindByValue(CStr(FnChkDBNull(strPrevValue, "String"))).Selected = True
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' KeyWords is split on StrSeperator. Positions 3, 4 and 5, where present, fill HDNIBTNo,
    ''' TXTFASTxnID and LBLBusnDt, and the loop starting at 3 skips shorter arrays. Example: parts
    ''' {a,b,C,101,T9} set ToolTxt "M", HDNIBTNo "101" and TXTFASTxnID "T9".
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim arrSplRtn As String()
            Dim lcntBgn As Integer
            Dim lcntEnd As Integer
            Dim BtnStat As String
            arrSplRtn = Split(KeyWords, StrSeperator, -1, CompareMethod.Binary)
            lcntEnd = arrSplRtn.Length - 1 'Decrement The Length By One As The Array Index Is (Length -1)
            For lcntBgn = 3 To lcntEnd Step 1
                Select Case lcntBgn
                    Case 3 'Record Id
                        HDNIBTNo.Value = arrSplRtn(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = arrSplRtn(4).ToString()
                    Case 5
                        LBLBusnDt.Text = arrSplRtn(5).ToString()
                End Select
            Next
            If arrSplRtn.Length > 2 Then
                BtnStat = arrSplRtn(2)
                ' Position 2 is a status code: "C" maps to "M", empty maps to "Z", and any other
                ' value is kept. With fewer than three parts the code is "Z".
                If BtnStat = "C" Then
                    ToolTxt.Value = "M"
                ElseIf BtnStat = "" Then
                    ToolTxt.Value = "Z"
                Else
                    ToolTxt.Value = arrSplRtn(2)
                End If
                ' A pending PRIMARYKEY is copied, with ACRONYM, into hidden fields, and the parent
                ' button is shown. The key is then cleared, so it is consumed by one page load.
                If Not Session("PRIMARYKEY") Is Nothing Then 'used for primary key for sub-master
                    HDN_HDU_PK_ID.Value = CStr(Session("PRIMARYKEY"))
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = CStr(Session("ACRONYM"))
                    FnToolbarActions(ToolTxt.Value, True) 'As Per The Toolbar Actions Should Be Visible Or Enadle.
                End If
                Session("PRIMARYKEY") = Nothing
            Else
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the first letter of the operation tag as ParentPgAction, preferring ViewState
    ''' OprtnTagTemp over the evOprtnTag column. "G" maps to "N": "GX" gives "N" and "A1" gives "A".
    ''' </summary>
    Public Function FnAsgnSessionVar()
        Try
            'If This Page Is A Child Page Dont Assign The Value To The VIEWSTATE("ParentPgAction")
            '       This Variable Holds The Toolbar Action Or Shall Have Understanding On It.
            If Me.ViewState("OprtnTagTemp") <> Nothing Then
                If Left(CStr(Me.ViewState("OprtnTagTemp")), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(CStr(Me.ViewState("OprtnTagTemp")), 1)
                End If
            Else
                If Left(FnRtnColValue("evOprtnTag"), 1) = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(FnRtnColValue("evOprtnTag"), 1) '- It Is Assumed That The First Letter Of OprtnTag Reveals The ToolBar Action.
                End If
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the action back: a view screen (StrScrType "V") always gets "V", and other screens
    ''' take ParentPgAction from FnAsgnSessionVar. The result is written to evOprtnTag before
    ''' FnAssignToDataset.
    ''' </summary>
    Public Function FnRetSessionVar()
        Try
            If StrScrType = "V" Then
                ToolTxt.Value = "V" '- Pass The Tool Bar Action To View As View Does Not Have A Toolbar
            Else
                ToolTxt.Value = CStr(Session("ParentPgAction")) '- Pass The Tool Bar Action In Case Of Other Pages Like ADD
            End If
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False) 'Pass Toolbar Action Value
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Save path: FnSetToDB receives the serialized fields. ReturnVal must hold at least two
    ''' elements: index 0 is returned, and index 1 goes to FuncGetXMLString before FnExecuteTask
    ''' runs.
    ''' </summary>
    Public Function FnSaveValues() As Object
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnFetchFrmDB.
    ''' </summary>
    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical in body to FnRetValues; any difference in what is fetched can only come from the
    ''' column values, such as evOprtnTag, set before the call.
    ''' </summary>
    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical in body to FnRetValues, with the same dependence on evOprtnTag and the other
    ''' columns for what the server returns.
    ''' </summary>
    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Returns An Array Containing 1. Success And 2.Key Fields Seperated By "|"
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Identical in body to FnRetValues; it likewise relies on the column values set beforehand.
    ''' </summary>
    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride) 'Returns An Array Containing 1. Success and 2.Key Fields Seperated By "|"
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but through FnDeleteFrmDB; ReturnVal(1) is still passed to
    ''' FuncGetXMLString after the delete.
    ''' </summary>
    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), False)
            Dim ReturnVal As String()
            ReturnVal = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(ReturnVal(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = ReturnVal(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

End Class
End Namespace
