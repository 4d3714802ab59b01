Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports System.Web.UI
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Xml
Imports System.Web.Mail
Imports System.ComponentModel
Imports TTDeveloper
Imports TTDBCommon
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTXMLMessage
Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_TDSCredit
    Inherits System.Web.UI.Page


    '************************''
    'Variable Declarations''
    '**********************''

    'Variable declaration for intilaizing clsStrManip

    '*****************************End Variable declaration*****************************************'

    '************************************************************************************''
    'Declare Objects of Controls in Parent Page[Not available in Childs page			''
    '***********************************************************************************''

#Region "** Function to Initialize Screen Session Values **"
    '*************************************************************************************** 
    '  Function         :  FnInitScrSessions()
    '  Input            :  NA
    '  Output           :  NA
    '  Functionality    :  Initializes Screen Session Values
    '***************************************************************************************
    Private Function FnInitScrSessions()
        Try
            ' Rebuilds the hidden value as "MID|SCR|MPT|ACR". Each part comes from the query
            ' string when present, otherwise from the same position of the previous value, so a
            ' postback without a query string keeps the old context. For example, "?MID=10" over a
            ' previous "7|TX|A|ABC" gives "10|TX|A|ABC".
            Dim strPageHdnVal As String
            strPageHdnVal = HdnPageQryStrVal.Value
            HdnPageQryStrVal.Value = ""
            If Request.QueryString("MID") <> "" Then
                HdnPageQryStrVal.Value = Request.QueryString("MID") & "|"
            Else
                HdnPageQryStrVal.Value = FnRetPageHdnVal(strPageHdnVal, 1) & "|"
            End If
            If Request.QueryString("SCR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("SCR") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPageHdnVal, 2) & "|"
            End If

            If Request.QueryString("MPT") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("MPT") & "|"
            Else
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPageHdnVal, 3) & "|"
            End If
            If Request.QueryString("ACR") <> "" Then
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & Request.QueryString("ACR")
            Else
                ' ACR is the last part, so no trailing "|" is added after it.
                HdnPageQryStrVal.Value = HdnPageQryStrVal.Value & FnRetPageHdnVal(strPageHdnVal, 4)
            End If

            ' HdnStrTag is overwritten only by a non-empty acronym. An empty one leaves the
            ' earlier tag in place.
            If FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) <> "" Then
                HdnStrTag.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            End If

        Catch
            Throw

        End Try
    End Function
#End Region

#Region "Return Boolean Value from Checkbox"
    Private Function FnRtnBlnValue(ByVal Ctrl As Object) As String
        Try
            ' Ctrl is late-bound, so a control without a Checked property fails only at run time.
            If Ctrl.Checked = True Then
                Return "Y"
            Else
                Return "N"
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Set Boolean Value to Checkbox"
    Private Function FnSetBlnValue(ByRef Ctrl As Object, ByVal CtrlValue As String)
        Try
            ' Any value other than "Y", including "" and Nothing, leaves the box unchecked.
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


#Region "** Function check for DBNull **"
    '*************************************************************************************** 
    '  Function         :  FnChkDBNull()
    '  Input            :  String To Be Filtered
    '  Output           :  Filtered String
    '  Purpose          :  While retrieving Data from DB it checks for nulls and converts to null strings
    '*************************************************************************************** 

    Function FnChkDBNull(ByVal strValue, ByVal StrType)
        Try

            ' "String" maps DBNull to "" and the numeric type names map it to 0. Any other type
            ' name leaves the value as it was.
            Select Case UCase(Trim(StrType))
                Case UCase("String")
                    If IsDBNull(strValue) = True Then
                        strValue = ""
                    End If
                Case UCase("Int16"), UCase("Int32"), UCase("Int64"), UCase("Double")
                    If IsDBNull(strValue) = True Then
                        strValue = 0
                    End If
            End Select

            'Remove Enter characters like \r and \n
            strValue = Replace(strValue, Chr(13) & Chr(10), "")
            strValue = Replace(strValue, Chr(13), "")
            strValue = Replace(strValue, Chr(10), "")

            Return Trim(strValue)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Checking the parent window is child"
    '************************************************************************
    'Function   :   FnVerifyChildPage
    'Purpose    :   Private Function which Verify the parent window is child page
    '************************************************************************
    Private Function FnVerifyChildPage()
        Try
            ' A CHILD value other than "YES" or "NO" leaves IsChildPage unchanged. The result is
            ' kept in ViewState for postbacks that lack the query string.
            If Request.QueryString("CHILD") Is Nothing Then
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

#Region "Retrieve From last execute event"
    Private Function FnGetItAction()
        Try
            Dim StrPgPrefix As String
            StrPgPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Session keys are built from the SCR part, so each screen code has its own action and
            ' callback pair. Both keys must be set before anything is restored.
            If Session(StrPgPrefix & "PrntTlBarAXN") IsNot Nothing Then
                If Not Session(StrPgPrefix & "CALLED") Is Nothing Then			 'While navigating
                    FnChangeColValues("evOprtnTag", Session(StrPgPrefix & "PrntTlBarAXN"), False)
                    ProcRetKeyFldValFrmSes(Session(StrPgPrefix & "CALLED"))
                End If
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "OM Task Groups Properties"
    Private Function FnOMTaskGroupsProp(ByVal dsFlds As System.Data.DataSet) As String
        Try
            Dim drRow As System.Data.DataRow
            Dim i, StrArrInx As Integer
            Dim StrClearCtrlValue As String
            Dim StrOMTaskGrp, StrOMTask As String
            Dim blnClearCtrl, blnEnable, blnVisible, blnReadOnly, blnRowHide As String
            ' An empty table gives -1 here, so the loop is skipped and Nothing is returned.
            StrArrInx = dsFlds.Tables("TBLOMTASK").Rows.Count - 1      'Get the count of Rows in OM Table

            For i = 0 To StrArrInx				                       'Loop through the no.of rows
                drRow = dsFlds.Tables("TBLOMTASK").Rows(i)	           'Get a row from the DS
                StrOMTask = ""				                           'Assign Empty String to variable
                StrOMTask = Trim(FnChkDBNull(drRow.Item("CTLID"), "String"))    'Get the Control Name from DS
                blnEnable = LCase(Trim(FnChkDBNull(drRow.Item("ENABLE"), "String")))
                blnVisible = LCase(Trim(FnChkDBNull(drRow.Item("VISIBLE"), "String")))
                blnReadOnly = LCase(Trim(FnChkDBNull(drRow.Item("READONLY"), "String")))
                blnRowHide = LCase(Trim(FnChkDBNull(drRow.Item("ROWHIDE"), "String")))
                blnClearCtrl = LCase(Trim(FnChkDBNull(drRow.Item("CLEARCTL"), "String")))
                StrClearCtrlValue = Trim(FnChkDBNull(drRow.Item("FOCUSTOCTRL"), "String"))
                If StrOMTask <> "" Then                         'If control name is not empty
                    ' Emits one script call per row, with the flags lower-cased. For example,
                    ' CTLID TXTAmt with ENABLE "Y" and the rest "N" gives
                    ' "FnTaskGroupsProp('TXTAmt','y','n','n','n','n')" plus a line break.
                    StrOMTaskGrp = StrOMTaskGrp & "FnTaskGroupsProp('" & StrOMTask & "','" & _
                    blnEnable & "','" & blnVisible & "','" & _
                    blnReadOnly & "','" & blnRowHide & "','" & _
                    blnClearCtrl & "')" & vbCrLf

                    'Set Focus to Control Received from DB
                    If StrClearCtrlValue <> "" Then
                        ViewState("FocusToCtrl") = StrClearCtrlValue
                        SetFocus(StrClearCtrlValue)
                    End If
                End If
                drRow = Nothing
            Next
            Return (StrOMTaskGrp)
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Registering OMTask Once the Page is Loaded"
    '**********************************************************
    'Procedure Name    :   FnGetOMTaskGroup
    'Input             :   NA
    'Output            :   NA
    'Function          :   To Register the OMTask which is loaded from Database
    '**********************************************************
    Private Function FnGetOMTaskGroup(ByVal dsFlds As System.Data.DataSet)
        Try
            Dim StrOMTaskGroup As String    'Variable to store the OMTask for each Control
            StrOMTaskGroup = FnOMTaskGroupsProp(dsFlds)
            ' Nothing and "" compare equal here, so an empty task list registers no script. The
            ' two branches differ only in the flag that tells ProcRegStartOMTask the "OMTask"
            ' script is already registered.
            If StrOMTaskGroup <> "" Then
                If Not IsStartupScriptRegistered("OMTask") Then
                    'Keep OM Task in ViewState
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, False)
                Else
                    'Keep OM Task in ViewState
                    ViewState("OMTaskGroup") = StrOMTaskGroup
                    ProcRegStartOMTask(StrOMTaskGroup, True)
                End If
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Assign the Caption Properties in OM "
    '*************************************************************************************** 
    '  Function         :  FnAsgnCaptn()
    '  Input            :  XMLDocument , string, string
    '  Output           :  NA
    '  Purpose          :  This function is used for Asigning the Caption Properties from OM 
    '***************************************************************************************
    Private Function FnAsgnCaptn(ByRef xmlDoc As XmlDocument,                    'Pass the Reference of XMLDocumnet being passed from Child Event
                                ByVal strCaptn As String,                       'Caption to be replaced
                                ByVal StrName As String,                        'Unique Name of Resource Id
                                ByVal ResValue As String) As String             'Resource String being passed from Language file
        Try
            Dim blnFreezeRes As Boolean                                         'Declaring Boolean Variable 
            Dim StrNode As String                                               'Declaring variable Node
            Dim NodeIdentifier As XmlNode                                       'Declaring variable for Node
            Dim XmlNodeElmnt As System.Xml.XmlNodeList
            blnFreezeRes = False                                                'Initialising variable to flag Freezing of Resource value
            ' Nothing and "" compare equal in VB string comparison, so an empty resource also
            ' keeps the existing caption.
            If ResValue <> Nothing Then                                         'Avoid Overwriting of Existing Caption when ResourceManager does not return values
                'XPath to get The Particular Caption Node
                StrNode = "DETAIL/Table[PageCtlName='" & StrName & "']/PageCtlName"
                ' Edits xmlDoc in place. The first PageCtlCaption sibling of the matching
                ' PageCtlName gets the resource text.
                NodeIdentifier = xmlDoc.SelectSingleNode(StrNode)               'Getting the Node using the XPath and assigning to NodeIdentifier 
                If Not IsNothing(NodeIdentifier) Then
                    'Furthur to Get the Child Node  i.e Caption Node with Identifier Node NodeIdentifier
                    XmlNodeElmnt = NodeIdentifier.ParentNode.SelectNodes("PageCtlCaption")
                    If XmlNodeElmnt.Count > 0 Then
                        XmlNodeElmnt.Item(0).InnerText = ResValue
                        blnFreezeRes = True
                    End If
                End If
            End If

            ' ResValue is returned only when a caption node was actually written. A missing node
            ' keeps strCaptn even if a resource exists.
            If blnFreezeRes = True Then                                         'Avoid Overwriting of Existing Caption when ResourceManager does not return values
                Return ResValue
            Else
                Return strCaptn
            End If
        Catch
            Throw
        End Try

    End Function
#End Region

#Region "Assign OM Session Values"

    '**********************************************************
    'Procedure Name    :FnAssgnSessValFrmOM()
    'Input             :NA
    'Output            :Nil
    'Function          :Assiging Values to Sessions
    '**********************************************************
    Private Function FnAssgnSessValFrmOM()
        Try
            Dim strSplitParam, strSplitLen As Integer
            Dim strOMSplitValues(), strOMSessionValues() As String

            If FnRtnColValue("evOMSessionValue") <> "" Then
                ' The expected format is "key|value,key|value". For example, "BR|001,CY|INR" sets
                ' Session("BR")="001" and Session("CY")="INR". Empty entries, such as after a
                ' trailing comma, are skipped.
                strOMSessionValues = FnSplit(FnRtnColValue("evOMSessionValue"), ",")
                strSplitLen = strOMSessionValues.Length - 1
                For strSplitParam = 0 To strSplitLen
                    If strOMSessionValues(strSplitParam) <> "" Then
                        ReDim strOMSplitValues(2)
                        ' An entry without a "|" is skipped.
                        ' Parts after the second are ignored, so "A|x|y" stores
                        ' only "x".
                        strOMSplitValues = FnSplit(strOMSessionValues(strSplitParam), "|")
                        If strOMSplitValues.Length > 1 AndAlso strOMSplitValues(0) <> "" Then
                            Session(strOMSplitValues(0)) = strOMSplitValues(1)
                        End If
                    End If
                Next
            End If
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "String Splitup"
    '************************************************************************
    'Function   :   FnSplit
    'Purpose    :   Split the Given Value
    'Input      :   String, String
    'Output     :   String Array
    '************************************************************************
    Private Function FnSplit(ByVal Value As String, ByVal Splitter As String) As String()
        Try
            ' An empty input yields a one-element array holding "", not an empty array.
            Return Split(Value, Splitter)

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Calling Sub Routine if Page has Tasks"
    '********************************************************************'
    ' Procedure Name : Fn Control Specific Task
    ' Inputs         : Control Name and State
    ' OutPuts        : Nil
    ' Function       : Calls Sub Routine 
    '********************************************************************'
    Private Function FnCtlSpecTasks(ByVal CtlID As String)
        Try
            ' Only these two control IDs reload a list; any other ID does nothing.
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
#End Region

#Region "New Record Triggering using Child Event"
    '****************************************************************************
    'Procedure Name       :   FnRecModifyStatus
    'Input                :   boolean
    'Output               :   NA
    'Purpose              :   Calls Child Events and Replaces Dynamically 
    '                         The top ToolBar with the Form and also does a 
    '                         Focus Back Functionality  
    '****************************************************************************   
    Private Function FnRecModifyStatus(Optional ByVal IsFrmErrMsg As Boolean = False)
        Try
            Dim StrArrTlBrChng() As String
            Dim StrArrBtnsEnblAftrRevt() As String
            If IsFrmErrMsg = False Then
                If HdnDynTlBrChange.Value <> "" Then
                    ' The part before the first "#" is the toolbar mode. A change for a different
                    ' mode is parked in ViewState and the hidden field is cleared.
                    StrArrTlBrChng = Split(HdnDynTlBrChange.Value, "#")
                    If StrArrTlBrChng(0) <> ToolTxt.Value Then
                        ViewState("DynTlBar") = HdnDynTlBrChange.Value
                        'Throw in another Page Variable
                        'IE Back Button works only after navigating to a different type of page
                        HdnDynTlBrChange.Value = ""
                    End If
                End If
            Else
                ' On the error path the parked change is put back only if it was made for the
                ' current mode, and is then dropped so it is restored once.
                If ViewState("DynTlBar") <> "" Then
                    StrArrBtnsEnblAftrRevt = Split(ViewState("DynTlBar"), "#")
                    If StrArrBtnsEnblAftrRevt(0) = ToolTxt.Value Then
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

#Region "Fill DropDownlist"
    '********************************************************
    'FnFillcombo function to populate the Dropdownlist and
    'keep the previously selected value selected.
    '*************************************************************
    Private Function FnFillcombo(ByVal ctrlName As System.Web.UI.WebControls.DropDownList, ByVal strPurpose As String)
        Try
            Dim ODS As System.Data.DataSet
            Dim StrCmbTex As String
            Dim StrCmbVal As String
            Dim intRow As Integer
            StrCmbTex = "<Select>"                              'Local variable to assign selected textvalue 
            StrCmbVal = ""                                      'Local variable to assign Selected Valued 
            ' The timestamp is the date in Global_asax.DateFormat, two spaces, then the time of
            ' day, with fractional seconds when nonzero. It is set before the request XML is
            ' built.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            'ODS.Tables(0) holds the description holds options to populate the DDL
            ODS = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), False), "")
            ' Text and value must be captured before Items.Clear, since clearing loses the
            ' selection.
            If Not IsNothing(ctrlName.SelectedItem) Then
                'StrcmbTex is the selected text value before db hit
                'StrcmbVal id the selected Value before db hit
                StrCmbTex = ctrlName.SelectedItem.Text
                StrCmbVal = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem("<Select>", ""))
            If ODS.Tables.Count > 0 Then
                Dim TBLTX As DataTable
                TBLTX = ODS.Tables(0)
                If TBLTX.Rows.Count > 0 Then
                    For intRow = 0 To TBLTX.Rows.Count - 1
                        ' With two or more columns, column 0 is the text and column 1 the value.
                        ' With one column, column 0 serves as both.
                        If TBLTX.Columns.Count > 1 Then
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(TBLTX.Rows(intRow).Item(0), TBLTX.Rows(intRow).Item(1)))
                        Else
                            ctrlName.Items.Add(New System.Web.UI.WebControls.ListItem(TBLTX.Rows(intRow).Item(0), TBLTX.Rows(intRow).Item(0)))
                        End If
                    Next
                End If
                TBLTX = Nothing
            End If
            ' Reselects the value chosen before the reload. The "<Select>" item with value "" is
            ' always present, so an empty previous value always matches. A previous value that is
            ' missing from the new list leaves no item selected.
            If Not IsNothing(ctrlName.Items.FindByValue(FnChkDBNull(StrCmbVal, "String"))) Then ctrlName.Items.FindByValue(FnChkDBNull(StrCmbVal, "String")).Selected = True
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Retrive Session Values into Fields Dataset"
    '********************************************************
    'Procedure Name         :   ProcRetKeyFldValFrmSes
    'Input Parameters       :Key Fields and Values 
    '                             1.CustomerID and Name indiividual key words need to be Seperated 
    '                                 with a New Line Chr "/r/n"
    'OutPut Parameters      :NA
    'Purpose                :Function splits the Value passed from the Child Form
    '                               and keeps it in ViewState
    '*************************************************************
    Public Function ProcRetKeyFldValFrmSes(ByVal KeyWords As String)

        Try
            Dim FrLoop As Integer
            Dim strsplit_len As Integer
            Dim strsplit() As String
            Dim StrTransId As String
            strsplit = Split(KeyWords, StrSeperator)
            strsplit_len = strsplit.Length - 1

            ' Only parts 3 to 5 carry field values. Fewer parts leave the remaining fields
            ' untouched. For example, parts x,y,C,IB1,TX9,BD set IB1, TX9 and BD and switch the
            ' toolbar to mode M.
            For FrLoop = 3 To strsplit_len
                Select Case FrLoop
                    Case 3
                        HDNIBTNo.Value = strsplit(3).ToString()
                    Case 4
                        TXTFASTxnID.Text = strsplit(4).ToString()
                    Case 5    ' For LBLBUsDt
                        LBLBusnDt.Text = strsplit(5).ToString()
                End Select
            Next
            'Change the Toolbar Functionality according to the UI Mode recieved from the child page
            If strsplit.Length > 2 Then
                StrTransId = strsplit(2)
                ' Mode "C" from the child opens the parent in "M", an empty mode gives "Z", and
                ' any other letter is used as is.
                If StrTransId = "C" Then
                    ToolTxt.Value = "M"
                ElseIf StrTransId = "" Then
                    ToolTxt.Value = "Z"
                Else
                    ToolTxt.Value = strsplit(2)
                End If
                If Session("PRIMARYKEY") IsNot Nothing Then
                    HDN_HDU_PK_ID.Value = Session("PRIMARYKEY")
                    BtnParent.Visible = True
                    HDNQryVUAcronym.Value = Session("ACRONYM")
                    FnToolbarActions(ToolTxt.Value, True)
                End If
                ' The primary key is cleared after every read, so a later return from a child does
                ' not pick up a stale key.
                Session("PRIMARYKEY") = Nothing
            Else
                ' Fewer than three parts, including an empty value, leave the toolbar in mode "Z".
                ToolTxt.Value = "Z"
            End If

        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Get Session Value"
    '************************************************************************
    'Function   :   FnAsgnSessionVar()
    'Purpose    :   Get the session value and set the value
    'Changed by :   18-Jun-2007
    '************************************************************************
    Public Function FnAsgnSessionVar()
        Try
            Dim LeftValue As String
            'Dynamic Toolbar passes OprtnTagTemp and its value as Child. So, Saving operation is done here
            If ViewState("OprtnTagTemp") <> Nothing Then
                ' ParentPgAction is the first letter of the operation tag, with "G" mapped to "N".
                ' For example, "GEN" gives "N" and "MOD" gives "M". The ViewState tag set by the
                ' dynamic toolbar takes precedence over evOprtnTag.
                LeftValue = Left(ViewState("OprtnTagTemp"), 1)
                If LeftValue = "G" Then
                    Session("ParentPgAction") = "N"
                Else
                    Session("ParentPgAction") = Left(ViewState("OprtnTagTemp"), 1)
                End If
            Else
                LeftValue = Left(FnRtnColValue("evOprtnTag"), 1)
                If LeftValue = "G" Then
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
            ' Screen type "V" forces view mode regardless of the action stored in the session.
            If StrScrType = "V" Then
                ToolTxt.Value = "V"
            Else
                ToolTxt.Value = Session("ParentPgAction")
            End If
            ' The mode is pushed into evOprtnTag and the dataset so the next request carries it.
            FnChangeColValues("evOprtnTag", ToolTxt.Value, False)
            FnAssignToDataset()
        Catch
            Throw
        End Try
    End Function
#End Region

#Region "Code Added for 12.8.0 Feature EDC-CG-00050"
    Public Function FnSaveValues() As Object
        Try

            ' Form values must be copied into the dataset first; otherwise the request XML carries
            ' the previous values.
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            ' Element 0 of the reply is returned to the caller. Element 1 is the reply XML, which
            ' is parsed back into the event variables and fields before FnExecuteTask runs, so the
            ' tasks see the returned values.
            StrDBRes = objOMan.FnSetToDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnSaveValues = StrDBRes(0)
            FnExecuteTask(False)
        Catch
            Throw
        End Try
    End Function

    Public Function FnRetValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            StrDBRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnRetValues = StrDBRes(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    Public Function FnGetUnauthorised() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            ' Unauthorised, history and draft fetches send the same request through FnFetchFrmDB.
            ' Which records come back depends only on the event variables and fields already set.
            StrDBRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetUnauthorised = StrDBRes(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    Public Function FnGetHistoryValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            StrDBRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetHistoryValues = StrDBRes(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    Public Function FnGetDraftValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            StrDBRes = objOMan.FnFetchFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnGetDraftValues = StrDBRes(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

    Public Function FnDeleteValues() As String
        Try
            FnAssignToDataset()
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)
            Dim StrDBRes As String()

            StrDBRes = objOMan.FnDeleteFrmDB(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
            objXmlMsg.FuncGetXMLString(StrDBRes(1), ColnEntVar, dsFlds, StrRtnErrMsg, StrDetXmlSchema)
            FnDeleteValues = StrDBRes(0)
            FnExecuteTask(False)

        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
