' Code-behind for a web page that views and edits a single GL head record, keyed by TXTGLHeadId,
' with a company drop-down. The query-string values MID, SCR, MPT and ACR are packed into one
' pipe-separated hidden field so they survive postbacks, and later steps read them back by
' position. Record data lives in the ColnEntVar collections and the dsFlds dataset. objXmlMsg
' turns these into an XML request for objOMan, and the reply is parsed back into the same two
' structures. Task-group rows become client script, and Session keys carry the toolbar operation
' between parent and child pages.
#Region "Namespaces"
Imports System.Runtime.InteropServices.Marshal
Imports System.Web.UI.Page
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Xml = System.Xml

#End Region

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page
#Region "Global Declaration"
    ''' <summary>
    ''' Receives the error text from parsing each reply in the round-trip methods below.
    ''' </summary>
    Dim StrRtnErrMsg As String
    Dim StrDetXmlSchema As String
    Dim dsFlds As DataSet
    ''' <summary>
    ''' Sent with dsFlds in every request, and refilled from every reply.
    ''' </summary>
    Dim ColnEntVar() As Collection
    ''' <summary>
    ''' A value of "V" makes FnRetSessionVar force view mode, whatever the parent passed.
    ''' </summary>
    Dim StrScrType As String
    Dim IsChildPage As Boolean
    ''' <summary>
    ''' Holds "MID|SCR|MPT|ACR": four positions, the last with no trailing pipe.
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Current toolbar action letter, such as "Z", "M" or "V", as set in ProcRetKeyFldValFrmSes and
    ''' FnRetSessionVar.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnStrTag As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Holds a "#"-separated value whose first segment is compared with ToolTxt in
    ''' FnRecModifyStatus.
    ''' </summary>
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents CBOCyId As System.Web.UI.WebControls.DropDownList
    Protected WithEvents TXTGLHeadId As TTtext.FRW.TTtext
#End Region

#Region "Function Initialise Script Variables and Session Variables"
    ''' <summary>
    ''' Rebuilds the hidden value one key at a time: a non-empty query-string value wins, otherwise
    ''' the same position of the previous hidden value is kept, so a postback without a query string
    ''' keeps what the first request supplied.
    ''' </summary>
    Private Function FnInitScrSessions()
        Try
            Dim tmpPageQryStr As String
            ' The old value is captured first because each fallback reads from it after the field
            ' has been overwritten.
            tmpPageQryStr = HdnPageQryStrVal.Value
            If Not Request.QueryString("MID") = "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(tmpPageQryStr, 1) & "|"
            End If
            If Not Request.QueryString("SCR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tmpPageQryStr, 2) & "|"
            End If
            If Not Request.QueryString("MPT") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tmpPageQryStr, 3) & "|"
            End If
            If Not Request.QueryString("ACR") = "" Then
                HdnPageQryStrVal.Value += Request.QueryString("ACR")
            Else
                HdnPageQryStrVal.Value += FnRetPageHdnVal(tmpPageQryStr, 4)
            End If
            ' The ACR value is copied into HdnStrTag only when non-empty, so an empty ACR leaves
            ' the previous tag in place.
            If Not FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) = "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

#Region "CheckBox Handling Function"
    ''' <summary>
    ''' Ctrl is late-bound, so any object with a Checked property works; checked gives "Y",
    ''' unchecked gives "N".
    ''' </summary>
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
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
    ''' Only the exact string "Y" checks the control; "y", "", Nothing or any other value clears it.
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
#End Region

#Region "To Eliminate Dbnull values while fetching from dataset"
    ''' <summary>
    ''' The type name is matched after trimming and upper-casing. For "String" a DBNull becomes "";
    ''' for Int16, Int32, Int64 and Double it becomes 0. The result then has line breaks stripped
    ''' and is trimmed, so a numeric DBNull comes back as "0" and " AB" &amp; vbCrLf &amp; "C "
    ''' comes back as "ABC".
    ''' </summary>
    Function FnChkDBNull(ByVal strValue, ByVal StrType)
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
            ' The CR+LF pair is removed before lone CR and LF, so no half of a pair is left
            ' behind.
            strValue = Replace(strValue, ChrW(13) & ChrW(10), "")
            strValue = Replace(strValue, ChrW(13), "")
            strValue = Replace(strValue, ChrW(10), "")
            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to Verify whether child page or not"
    ''' <summary>
    ''' A missing key or "NO" gives False and "YES" gives True; any other value leaves the field at
    ''' its default False. The flag is copied to ViewState so it is still available on postbacks.
    ''' </summary>
    Private Function FnVerifyChildPage()
        Try
            If Request.QueryString("CHILD") Is Nothing Then
                'This query string checks whether this page is a child page called from another page. If it is missing this page is not called from any other page.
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
#End Region

#Region "Function to Collect Called Screen Key Field Value and Action Tag"
    ''' <summary>
    ''' The key is the SCR position of the hidden field. Only when both the parent action and the
    ''' CALLED entry exist for that key does the page take over the parent's operation tag and load
    ''' key fields from the CALLED string.
    ''' </summary>
    Private Function FnGetItAction()
        Try
            Dim StrKey As String                'KEY
            StrKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(StrKey & "PrntTlBarAXN") Is Nothing Then
                If Not Session(StrKey & "CALLED") Is Nothing Then
                    FnChangeColValues("evOprtnTag", Session(StrKey & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(CStr(Session(StrKey & "CALLED")))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Tab Handling"
    ''' <summary>
    ''' Emits one FnTaskGroupsProp(...) line per TBLOMTASK row with a non-empty CTLID; the flag
    ''' columns are lower-cased. For example, CTLID "CBOCyId" with ENABLE "True" and VISIBLE "FALSE"
    ''' yields FnTaskGroupsProp('CBOCyId','true','false',...). If no row qualifies, the result is
    ''' Nothing, which callers compare equal to "".
    ''' </summary>
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As DataSet) As String
        Dim i As Integer
        Dim StrCtlId, StrEnable, StrVisible, StrReadOnly, StrRowHide, StrClearCtl, StrFocusToCtrl As String
        Dim strbool As String
        Try
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                With dsFlds.Tables("TBLOMTASK").Rows(i)
                    StrCtlId = Trim(CStr(FnChkDBNull(.Item("CTLID"), "String")))
                    StrEnable = LCase(Trim(CStr(FnChkDBNull(.Item("ENABLE"), "String"))))
                    StrVisible = LCase(Trim(CStr(FnChkDBNull(.Item("VISIBLE"), "String"))))
                    StrReadOnly = LCase(Trim(CStr(FnChkDBNull(.Item("READONLY"), "String"))))
                    StrRowHide = LCase(Trim(CStr(FnChkDBNull(.Item("ROWHIDE"), "String"))))
                    StrClearCtl = LCase(Trim(CStr(FnChkDBNull(.Item("CLEARCTL"), "String"))))
                    StrFocusToCtrl = Trim(CStr(FnChkDBNull(.Item("FOCUSTOCTRL"), "String")))
                    If Not StrCtlId = "" Then


                        ' FOCUSTOCTRL is left out of the script and kept in ViewState instead;
                        ' when several rows name one, the last wins.
                        strbool = strbool & "FnTaskGroupsProp('" & StrCtlId & "','" & StrEnable & "','" & StrVisible & "','" & StrReadOnly & "','" & StrRowHide & "','" & StrClearCtl & "')" & vbCrLf



                        If Not StrFocusToCtrl = "" Then ViewState("FocusToCtrl") = StrFocusToCtrl
                    End If
                End With
            Next
            Return strbool
        Catch
            Throw
        End Try
    End Function

    ' Function to fetch Task Group enable/disable related information
    Private Function FnGetOMTaskGroup(ByVal dsFlds As DataSet)
        Try
            Dim sbTaskGroup As String
            ' The script is saved in ViewState in both branches. The second argument to
            ' ProcRegStartOMTask is True only when a startup script keyed "OMTask" is already
            ' registered.
            sbTaskGroup = FnOMTaskGroupsProp(dsFlds)
            If Not sbTaskGroup = "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    ViewState("OMTaskGroup") = sbTaskGroup
                    ProcRegStartOMTask(sbTaskGroup, False)
                Else
                    ViewState("OMTaskGroup") = sbTaskGroup
                    ProcRegStartOMTask(sbTaskGroup, True)
                End If
                ' Focus is applied only when a focus target has been stored in ViewState, which
                ' keeps it across postbacks.
                If ViewState("FocusToCtrl") <> Nothing Then SetFocus(CStr(ViewState("FocusToCtrl")))
            End If
        Catch
            Throw
        End Try
    End Function

    'To Assign Captions from Operation Manager to XML Message Details
    Private Function FnAsgnCaptn(ByRef xmlDoc As Xml.XmlDocument, ByVal strCaptn As String, ByVal StrName As String, ByVal ResValue As String) As String
        ' Finds the DETAIL/Table element whose PageCtlName equals StrName and writes ResValue into
        ' its first PageCtlCaption child. It returns ResValue when that write happens, otherwise
        ' strCaptn; an empty or Nothing ResValue leaves the XML untouched.
        Dim blnSuccess As Boolean
        Dim XnList As Xml.XmlNodeList
        Dim xNode As Xml.XmlNode
        Dim xPath As String
        Try
            blnSuccess = False
            If Not ResValue = Nothing Then
                xPath = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"     'PageCtlName is used since no other node is available having same xpath
                xNode = xmlDoc.SelectSingleNode(xPath)
                If Not IsNothing(xNode) Then
                    XnList = xNode.ParentNode.SelectNodes("PageCtlCaption")
                    ' The colon keeps blnSuccess = True inside the single-line If, so success is
                    ' recorded only when a caption node existed.
                    If XnList.Count > 0 Then XnList.Item(0).InnerText = ResValue : blnSuccess = True
                End If
            End If
            If blnSuccess Then
                FnAsgnCaptn = ResValue
            Else
                FnAsgnCaptn = strCaptn
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' evOMSessionValue has the form "name|value,name|value"; "A|1,B|2" sets Session("A")="1" and
    ''' Session("B")="2". Empty entries, entries without a pipe and entries with an empty name are
    ''' skipped, and anything after a second pipe is ignored.
    ''' </summary>
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim i, ival As Integer
            Dim arrSession() As String
            Dim arrSessionVar() As String
            If Not FnRtnColValue("evOMSessionValue") = "" Then
                arrSession = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                ival = arrSession.Length - 1
                For i = 0 To ival
                    If Not arrSession(i) = "" Then
                        ReDim arrSessionVar(2)
                        arrSessionVar = FnSplit(arrSession(i), "|")
                        If arrSessionVar.Length > 1 AndAlso Not arrSessionVar(0) = "" Then
                            Session(arrSessionVar(0)) = arrSessionVar(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function

    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            Return Split(Value, Splitter)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Only CBOCyId has a specific task, a reload with list purpose "CY"; any other ID does
    ''' nothing.
    ''' </summary>
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            Select Case CtlID
                Case "CBOCyId"
                    FnFillcombo(CBOCyId, "CY")
            End Select
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Moves the dynamic-toolbar value in either direction. Normally, a value whose first "#"
    ''' segment differs from ToolTxt is moved to ViewState and the hidden field is cleared. On the
    ''' error path it is restored only when its first segment now equals ToolTxt. For example,
    ''' "M#..." is stashed while ToolTxt is "Z" and put back after an error while ToolTxt is "M".
    ''' </summary>
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            If IsFrmErrMsg = False Then
                If Not HdnDynTlBrChange.Value = "" Then
                    Dim arrModVal() As String
                    arrModVal = Split(HdnDynTlBrChange.Value, "#")
                    If Not arrModVal(0) = ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                If ViewState("DynTlBar") <> "" Then
                    Dim arrModVal() As String
                    arrModVal = Split(ViewState("DynTlBar"), "#")
                    If arrModVal(0) = ToolTxt.Value Then
                        HdnDynTlBrChange.Value = ViewState("DynTlBar")
                        ViewState("DynTlBar") = ""
                    End If
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to Fill all Combo Box"
    ''' <summary>
    ''' Remembers the selected value, asks for the list by purpose, and rebuilds the items with
    ''' "&lt;Select&gt;" as the first entry. Column 0 is the text, and column 1 is the value when
    ''' the table has two or more columns; otherwise column 0 is used for both.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim i, ICount As Integer
            Dim StrText As String = "<Select>"
            Dim StrValue As String = ""
            Dim tmpDs As DataSet
            Dim tmpDtTbl As DataTable
            ' The request is stamped with the date in Global_asax.DateFormat, two spaces, then the
            ' time of day; each round-trip method uses the same stamp.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            tmpDs = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            If Not IsNothing(ctrlName.SelectedItem) Then StrText = ctrlName.SelectedItem.Text : StrValue = ctrlName.SelectedItem.Value

            ctrlName.Items.Clear()
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If tmpDs.Tables.Count > 0 Then
                tmpDtTbl = tmpDs.Tables(0)
                If tmpDtTbl.Rows.Count > 0 Then
                    ICount = tmpDtTbl.Rows.Count - 1
                    For i = 0 To ICount
                        If tmpDtTbl.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(tmpDtTbl.Rows(i).Item(0), tmpDtTbl.Rows(i).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(tmpDtTbl.Rows(i).Item(0), tmpDtTbl.Rows(i).Item(0)))
                        End If
                    Next
                End If
                tmpDtTbl = Nothing
            End If
            ' The previous value is reselected only if it is still in the new list; an empty
            ' previous value matches the "<Select>" entry.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrValue, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(StrValue, "String")).Selected = True

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "General Event Action subs"
    ''' <summary>
    ''' Splits on StrSeperator. Position 4 fills TXTGLHeadId and position 2 is the action tag. For
    ''' example, parts [a, b, "C", d, "1001"] give TXTGLHeadId "1001", ToolTxt "C" and
    ''' FnToolbarActions("M", True).
    ''' </summary>
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)
        Try
            Dim i, ival As Integer
            Dim arrList() As String
            Dim StrTag As String
            arrList = Split(KeyWords, StrSeperator)
            ival = arrList.Length - 1

            ' The loop starts at 3, and position 3 is matched but has no action.
            For i = 3 To ival
                Select Case i
                    Case 3
                    Case 4 'AccGroCode
                        TXTGLHeadId.Text = arrList(4).ToString
                End Select
            Next
            If arrList.Length > 2 Then
                StrTag = arrList(2)
                Select Case StrTag
                    Case "C"
                        ToolTxt.Value = arrList(2)
                        FnToolbarActions("M", True)
                    ' An empty tag means no action was passed, so the page falls back to "Z".
                    Case ""
                        ToolTxt.Value = "Z"
                        FnToolbarActions("Z", True)
                    Case Else
                        ToolTxt.Value = arrList(2)
                        FnToolbarActions(ToolTxt.Value, True)
                End Select
            Else
                ' With fewer than three parts only ToolTxt is set, and no toolbar action is run.
                ToolTxt.Value = "Z"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Function to Assign Tool bar Operation Tag to Session and Hidden Field"
    'Add the related fields to this function so that when ever form is invoked through parent it will get needed information.
    Function FnAsgnSessionVar()
        ' Takes the first letter of OprtnTagTemp when set, otherwise of evOprtnTag, and maps "G"
        ' to "N"; "GX" stores "N" and "E..." stores "E" in Session("ParentPgAction").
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
        Catch
            Throw
        End Try
    End Function
    'This function is to initialize the hidden field value from the session variable while launching the child page
    Function FnRetSessionVar()
        ' Reads back what FnAsgnSessionVar stored and writes it into evOprtnTag, then calls
        ' FnAssignToDataset so the dataset carries the same tag.
        Try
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
#End Region

#Region "Function to Reach OM during Edit/Save"
    ''' <summary>
    ''' FnAssignToDataset runs first so the request reflects the current controls. The reply array
    ''' must have at least two elements: element 1 is parsed back into ColnEntVar and dsFlds, and
    ''' element 0 is returned. FnExecuteTask runs only after the reply has been loaded.
    ''' </summary>
    Function FnSaveValues()
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same sequence as FnSaveValues, but the request goes through FnFetchFrmDB.
    ''' </summary>
    Function FnRetValues() As String
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues, so the request differs only through state already placed in
    ''' ColnEntVar and dsFlds before the call.
    ''' </summary>
    Function FnGetUnauthorised() As String
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues; what is fetched depends on the operation tag and fields set
    ''' beforehand.
    ''' </summary>
    Function FnGetHistoryValues() As String
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' The body matches FnRetValues; the draft case is told apart only by the state already in
    ''' ColnEntVar and dsFlds.
    ''' </summary>
    Function FnGetDraftValues() As String
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Same sequence as FnSaveValues, but the request goes through FnDeleteFrmDB, and the reply
    ''' refills the same collections and dataset.
    ''' </summary>
    Function FnDeleteValues() As String
        Try
            Dim strResult As String
            Dim arrXmlString() As String
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            arrXmlString = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg))
            objXmlMsg.FuncGetXMLString(arrXmlString(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            strResult = arrXmlString(0)
            FnExecuteTask(False)
            Return strResult
        Catch
            Throw
        End Try
    End Function
#End Region
End Class
End Namespace
