' Handles the toolbar actions of a GL enquiry page (cancel, clear, edit, add, main page open and
' view page open). Each action resets or reloads the controls and dataset and sets the ViewState
' flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction later reads to decide which fields to
' clear. Edit and add stop early with a message page unless FnRetValues returns "-1". The helper
' procedures build JavaScript blocks and register them as startup scripts: toolbar rebuild, focus,
' task group, report window. Other helpers write captions into the page's XML document.
Imports System.Web.UI
Imports System.Xml
Imports System.IO
Imports System.Web

Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper.Exceptions

Imports WELNONO.TTMessages
Imports System.Web.UI.WebControls
Imports DAL_FAS.FAS
Imports OM_FAS.FAS.ObjStatement

Namespace WELNONO
Partial Public Class UL_GLEnquiryFT_Add
    Inherits System.Web.UI.Page


#Region "Private Procedures - ActionPerFormed"

    ''' <summary>
    ''' Clears parent-frame controls only when this page is not a child page. It blanks the record
    ''' status labels and their dataset columns, hides Xml2, and sets both clear flags so a later
    ''' clear empties key and non-key fields. It also restores the default task group script, then
    ''' clears the controls, dataset and key controls.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If Not (IsChildPage) Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If


            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""

            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            'NEED TO UPD THE ABOVE RECORD STAUS LABELS IN THE XML DATASET

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True

            ViewState("FocusToCtrl") = Nothing
            ' The session key is the second segment of HdnPageQryStrVal plus "PrntTlBarAXN", so
            ' only the stored toolbar action for this page value is dropped.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            ' The default task group replaces the current one. Its script is registered under the
            ' "DefaultOMTask" key, because IsFromPB is passed as True, and only when a value is
            ' stored.
            ViewState("OMTaskGroup") = ViewState("DefaultOMTask")
            If (ViewState("OMTaskGroup") <> Nothing) Then ProcRegStartOMTask(ViewState("OMTaskGroup"), True)
            FnChangeColValues("evTaskName", "", False)
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()

            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The flags come from the last action: cancel sets both True, add sets only the non-key flag,
    ''' and edit and view set both False, so only the dataset is cleared. A focus script is added
    ''' only when none is registered yet, so an earlier SetFocus in the same request is kept.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If (ViewState("ClrKeyFlds") = True) Then
                FnClearKeyCtls()
                If Not (IsChildPage) Then FnClearParentFrmKeyCtls()
                If Not (IsStartupScriptRegistered("focus")) Then FnFocusToFirstKCtl()
            End If

            If (ViewState("ClrNonKeyFlds") = True) Then
                FnClearCtls()
                If Not (IsChildPage) Then FnClearParentFrmCtls()
                If Not (IsStartupScriptRegistered("focus")) Then FnFocusToFirstCtl()
            End If

            ' The dataset is cleared whatever the flags are.
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs only after FnRetValues succeeds, signalled by "-1". Any other result shows a message
    ''' page for the current tool action and leaves controls, flags and toolbar untouched.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            'Enters only when the user clicks actions other than main page open.
            Dim Ret As Object
            Ret = FnRetValues()

            ' Ret is an Object, so this is a late-bound comparison with the string "-1".
            If Ret <> ("-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Return
            End If

            ' After retrieval the toolbar string is prefixed with ToolTxt and "#". With ToolTxt
            ' "T" and a previous value "X", a record whose evRecModifiedStatus is "Y" gives
            ' "T#D|Y:X"; otherwise the result is "T#X".
            FnRetriveFromDs()
            '********************************************************************************************************
            'Checks if the last updation was sucessful or not. depending on the outcome either the processed or the unprocessed
            'toolbar is regenerated
            '********************************************************************************************************
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                'Records Has been sucessfully updated in the Database
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y" & ":" & HdnDynTlBrChange.Value

            Else
                'There is no change in Table Data. Hence used the Generated toolbar
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' Both flags are False, so a following clear action keeps the loaded values in key and
            ' non-key controls.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same "-1" guard as edit. Non-key controls are emptied before the dataset is read
    ''' back. The flags then keep key fields but let a later clear empty non-key fields.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim Ret As Object
            'Enters only when the user clicks actions other than main page open.
            Ret = FnRetValues()
            If Ret <> ("-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Return
            End If

            If Not (IsChildPage) Then FnClearParentFrmCtls() 'not clearing ctrls if CancelAction is done from child screen
            FnClearCtls()

            FnRetriveFromDs()
            '********************************************************************************************************
            'Add Action performed hence any changes of toolbar should be reverted.
            '********************************************************************************************************
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True

            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Main page open only delegates to FnTTSelView.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            FnTTSelView()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces ToolTxt to "V" before the toolbar script and the HdnDynTlBrChange prefix are built,
    ''' so both use it. Inputs and sub-controls are disabled while buttons stay enabled. Focus goes
    ''' to txtGetIt only if that element is enabled in the browser.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()

            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value


            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)


            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "private Procedures - Common"
    ''' <summary>
    ''' Screen type precedence: ViewState("ScrType") when set, otherwise "Y" when the page has a
    ''' child page, otherwise "N". The value is kept in HdnScrType and passed to both objTB.Build
    ''' and objTB.fnChangeTBBtn on the client.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim JavaString As String
            Dim StrScrType As String

            If ViewState("ScrType") <> Nothing Then
                StrScrType = ViewState("ScrType")
            ElseIf blnHasChildPage Then
                StrScrType = "Y"
            Else
                StrScrType = "N"
            End If


            HdnScrType.Value = Trim(StrScrType)

            JavaString = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrType) & "');" _
                       & "objTB.fnChangeTBBtn('" & Trim(StrScrType) & "');" _
                       & "</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", JavaString)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Registers under the key "focus". A second registration with the same key is ignored, so the
    ''' first focus request in a page request wins, and ProcClearAction checks this key before
    ''' adding its own focus.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strFocusScript As String
            strFocusScript = "<SCRIPT language='javascript'>" & _
                                "if (document.getElementById('" + ctrl + "').disabled == false)" & _
                                "{document.getElementById('" + ctrl + "').focus()};" & _
                                "</SCRIPT>"
            RegisterStartupScript("focus", strFocusScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' strTaskGroup is written as the raw script body. The two keys let a default task script and a
    ''' specific one both be emitted in one request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim strStartupScript As String
            strStartupScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", strStartupScript)
            Else
                RegisterStartupScript("DefaultOMTask", strStartupScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the control-setting columns of every TBLOMTASK row in place while keeping the rows.
    ''' The table must exist in dsFlds, or the lookup fails and the exception is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(i)
                dr("CTLID") = ""
                dr("ENABLE") = ""
                dr("VISIBLE") = ""
                dr("READONLY") = ""
                dr("ROWHIDE") = ""
                dr("CLEARCTL") = ""
                dr("FOCUSTOCTRL") = ""
                dr = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Each DataView row's Name is expected to start with the page id plus one separator character.
    ''' For example, with page id "ABC" and Name "ABC_BrID", Mid from position 5 gives "BrID". That
    ''' name selects the XML Table element whose PageCtlName matches, and its first PageCtlCaption
    ''' receives the row's Value.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
        Dim CtlId As String
        Try
            Dim nodesCaptn As XmlNodeList
            Dim nodeCtlId As XmlNode
            Dim strXpath As String
            Dim i As Integer
            Dim CtlName As String
            CtlId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For i = 0 To DView.Count - 1
                CtlName = Mid(DView.Item(i)("Name"), CtlId.Length + 2)
                strXpath = "DETAIL/Table[PageCtlName='" & CtlName _
                            & "']/PageCtlName"
                nodeCtlId = xmlDoc.SelectSingleNode(strXpath)
                ' Rows with no matching control node, or with no caption node, are skipped
                ' silently.
                If Not IsNothing(nodeCtlId) Then
                    nodesCaptn = nodeCtlId.ParentNode.SelectNodes("PageCtlCaption")
                    If nodesCaptn.Count > 0 Then
                        nodesCaptn.Item(0).InnerText = DView.Item(i)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            ' Backslashes are doubled so they stay literal inside the single-quoted JavaScript
            ' string passed to window.open.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrRptServerPath As String
            StrRptServerPath = "<script language='javascript'>window.open('" _
                                & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrRptServerPath)
        Catch
            Throw
        End Try
    End Sub

    '********************************************************************************************************
    'This procedure gets the Language specific Field names for all the controls and assigns them to the Caption property of their 
    'corresponding labels
    '********************************************************************************************************
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim CtlId As String
        Try
            '********************************************************************************************************
            ' Procedure Name - ProcAsgnValToCaptn
            ' Arguments      - xmlDoc - The XML document carrying the entire page's control and their values
            '
            ' Function       - This Procedure reads the Language specific field names from the resource file and assigns it to the corresponding labels
            '                  Calls a function that reads the Language specific Message from the resource file and assigns it to the Caption property of the labels
            ' Calls To       - FnAsgnCaptn 
            '********************************************************************************************************
            CtlId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)

            ' Each label gets what FnAsgnCaptn returns from four inputs: the XML document, an
            ' English default caption, the field key, and the resource text stored under "<page
            ' id>_<field key>" for strlang with type "CAPTION", for example "<page id>_BrID" for
            ' the branch label.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "GLEnquiry", "PGCaption", objTdll.FNReadResource(CtlId & "_" & "PGCaption", strlang, "CAPTION"))
            LTTDBusnsDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "As On Date", "BusnsDt", objTdll.FNReadResource(CtlId & "_" & "BusnsDt", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "BranchID", "BrID", objTdll.FNReadResource(CtlId & "_" & "BrID", strlang, "CAPTION"))
            LTXTGLHeadID.Text = FnAsgnCaptn(xmlDoc, "GLHeadID From", "GLHeadID", objTdll.FNReadResource(CtlId & "_" & "GLHeadID", strlang, "CAPTION"))
            LTTDToDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "To Date", "ToDate", objTdll.FNReadResource(CtlId & "_" & "ToDate", strlang, "CAPTION"))
            LTTDFromDate_TEXT.Text = FnAsgnCaptn(xmlDoc, "From Date", "FromDate", objTdll.FNReadResource(CtlId & "_" & "FromDate", strlang, "CAPTION"))
            LTXTGLHeadTo.Text = FnAsgnCaptn(xmlDoc, "GLHeadID To", "GLHeadTo", objTdll.FNReadResource(CtlId & "_" & "GLHeadTo", strlang, "CAPTION"))
            LCBOCboDate.Text = FnAsgnCaptn(xmlDoc, "Date", "CboDate", objTdll.FNReadResource(CtlId & "_" & "CboDate", strlang, "CAPTION"))


        Catch
            Throw
        End Try
    End Sub

#End Region
End Class
End Namespace
