Imports System
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Data
Imports System.Web.UI
Imports System.Web
Imports System.Data.SqlClient
Imports System.Math


Imports WELNONOFRW.FRW.ExceptionManager
Imports WELNONOFRW.FRW.ApplicationConfiguration
Imports WELNONO.FAS.OM


Namespace WELNONO
Partial Public Class UL_MiscTrans_SO_Add
    Inherits System.Web.UI.Page

#Region "Variable Declarations"

#Region "Page Specific Variables Declaration : "

#End Region

#Region "Page Controls Declaration : "
#End Region

#End Region

#Region "Button Events Declaration : "

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    '''   In case of Draft tool-bar action this method calls the function which calls 
    '''   a method that handles the persistance of data.  The functions also raises and
    '''   logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>

    Private Sub ProcDraftAction()

        ' No handling is done here; Throw rethrows the exception with its original stack.
        Try

            ' Only "-1" counts as success. Any other return is passed to FnShowMsgPage together
            ' with the pressed toolbar action.
            Select Case FnSaveValues()
                Case "-1"
                    FnRetriveFromDs()

                    ' The current action and "#" are prepended, so earlier entries of
                    ' HdnDynTlBrChange are kept behind it.
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ' Both flags are read by ProcClearAction. True clears the key and non-key
                    ' fields after a successful draft.
                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("F", True)

                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of History tool-bar action this method calls the function which calls 
    ''' a method that handles the  persistance of data.  The functions also raises 
    ''' and logs the error message returned by its inner sub-ordinate functions.
    ''' In case of History tool-bar action this function calls another function to
    ''' retrive all child records exist for this key feilds.
    ''' It also used to dispay the successful message.
    ''' </remarks>
    Private Sub ProcGetHistoryAction()

        Try

            Select Case FnGetHistoryValues()
                Case "-1"
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    FnShowNonKeyFlds(False, True)
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of Get Draft tool-bar action this method calls the function which calls 
    ''' a method that handles the  persistance of data.  The function also raises 
    ''' and logs the error message returned by its inner sub-ordinate functions.
    ''' In case of Get Draft tool-bar action this function calls another function to
    ''' retrive all child records exist for this key feilds.
    ''' It also used to dispay the successful message.
    ''' </remarks>
    Private Sub ProcGetDraftAction()

        Try
            Select Case FnGetDraftValues()
                Case "-1"
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of Get Unauthorised tool-bar action this method calls the function which calls 
    ''' a method that handles the  persistance of data.  The function also raises 
    ''' and logs the error message returned by its inner sub-ordinate functions.
    ''' In case of Get Unauthorised tool-bar action this function calls another function to
    ''' retrive all child records exist for this key feilds.
    ''' It also used to dispay the successful message.
    ''' </remarks>
    Private Sub ProcGetUnauthorised()

        Try

            Select Case FnGetUnauthorised()
                Case "-1"
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False

                    ' Unauthorised records are shown with their key and sub-key controls disabled.
                    FnShowNonKeyFlds(False, False)
                    FnEnableKeyCtls(False)
                    FnEnableSubKeyCtls(False)
                    FnEnableBtnCtls(True)
                    SetFocus("txtGetIt")
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    '''   In case of Approval tool-bar action this method calls the function which calls 
    '''   a method that handles the persistance of data.  The functions also raises and
    '''   logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>
    Private Sub ProcApprovalAction()
        Try

            Select Case FnSaveValues()
                Case "-1"
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("AP", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of Reject tool-bar action this method calls the function which calls 
    ''' a method that handles the persistance of data.  The function also raises and
    ''' logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>
    Private Sub ProcRejectAction()
        Try

            Select Case FnSaveValues()
                Case "-1"
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("R", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of Confirm tool-bar action this method calls the function which calls 
    ''' a method that handles the persistance of data.  The function also raises and
    ''' logs the error message returned by its inner sub-ordinate functions.
    ''' In case of Confirm tool-bar action this function calls another function to
    ''' update all child records exist for this key feilds.
    ''' </remarks>
    Private Sub ProcConfirmAction()
        Try

            Select Case FnSaveValues()
                Case "-1"
                    'Calls post method of LS AS
                    Dim strChildRtn() As String
                    Dim strTxnNarr As String
                    ' FnLSASMSG gets an XML string built from ColnEntVar, dsFlds and StrErrMsg,
                    ' and it runs before FnRetriveFromDs, so it sees the dataset as saved. An
                    ' element 0 of "NO" means no reference was returned, and the success message
                    ' is left unchanged.
                    strChildRtn = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)

                    If Not strChildRtn(0) = "NO" Then
                        ' Element 1 is narration text that is searched for inside StrRtnErrMsg.
                        ' String.Replace throws ArgumentException when the search text is empty,
                        ' so element 1 must be non-empty whenever element 0 is not "NO".
                        strTxnNarr = strChildRtn(1).ToString()
                        StrRtnErrMsg = StrRtnErrMsg.Replace(strTxnNarr, strTxnNarr & " -                   LS AS Reference No :" & strChildRtn(0).ToString())
                    End If
                    'Calls post method of LS AS Ends
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = True
                    ViewState("ClrNonKeyFlds") = True

                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("CN", True)
                Case Else

                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    ''' In case of Execute tool-bar action this method calls the function which calls 
    ''' a method that handles the persistance of data.  The function also raises and
    ''' logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>
    Private Sub ProcExecuteAction()
        Try

            Select Case FnExecuteValues()
                Case "-1"
                    ' Execute does not reload from the dataset, extend HdnDynTlBrChange or change
                    ' the clear flags.
                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)


            End Select

        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    '''   In case of Print tool-bar action this method calls the function which calls 
    '''   a method that handles the persistance of data.  The functions also raises and
    '''   logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>
    Private Sub ProcPrintAction()
        Try


            Select Case FnPrintValues()
                Case "-1"
                    Dim DR As DataRow
                    ' Only the first TBLCONTROLDEF row is read for the report URL, so that table
                    ' must hold at least one row when printing succeeds.
                    DR = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(DR("URL"))
                    DR = Nothing
                    FnFocusToFirstCtl()
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)
            End Select

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the respective DAL methods based on the tool-bar selections
    ''' </summary>
    ''' <remarks>
    '''   In case of Delete tool-bar action this method calls the function which calls 
    '''   a method that handles the persistance of data.  The functions also raises and
    '''   logs the error message returned by its inner sub-ordinate functions.
    ''' </remarks>

    Private Sub ProcDeleteAction()
        Try

            Select Case FnDeleteValues()
                Case "-1"

                    ' Delete leaves ClrKeyFlds and ClrNonKeyFlds at whatever values earlier
                    ' actions set.
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("D", True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try


    End Sub


#End Region

#Region "Miscellaneous Procedure Declaration :"


    ''' <summary>
    ''' This procedure handles the cancel button functionalty.
    ''' </summary>
    ''' <remarks>
    ''' This method calls the procedure which either calls the 
    ''' desired dollar message or dollar error message .
    ''' 
    ''' </remarks>
    ''' 
    Private Sub ProcCancelAction()
        Try

            ' A child page skips the parent-frame clears and resets only its own controls.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            'To Check If all data are being cleared 
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)



            Xml2.Visible = False

            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen code plus "PrntTlBarAXN". For example, screen code S1
            ' gives S1PrntTlBarAXN.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            'Start For OMTASKGROUP
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)
            'End For OMTASKGROUP

            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)


        Catch
            Throw
        End Try


    End Sub

    ''' <summary>
    ''' This procedure clears the controls which are required to be being cleared
    ''' </summary>
    ''' <remarks>
    ''' This method clears the key control or non-key control depending on the value  
    ''' of a flag called ClrKeyFlds ot ClrNonKeyFlds 
    ''' for current page
    ''' </remarks>
    ''' Calls function(s)
    ''' FnClearCtls
    ''' FnClearKeyCtls
    ''' FnClearDataset
    Private Sub ProcClearAction()
        Try

            ' A flag that was never set compares as False under late binding, so nothing is
            ' cleared until an action sets the flag.
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()

                ' RegisterStartupScript ignores a key that is already registered. A SetFocus call
                ' made earlier in the request therefore wins over the default first-control focus.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()
            End If

            ' The non-key clear can also register "focus". When both flags are True, the
            ' key-control focus set just above takes effect and this one is skipped.
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()
            End If

            FnClearDataset()
        Catch
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' This procedure handles the edit button functionalty.
    ''' </summary>
    ''' <remarks>
    ''' This method calls the procedure which either calls the 
    ''' desired dollar message or dollar error message .
    ''' 
    ''' </remarks>
    ''' Calls Function(s)
    ''' FnRetValues()
    ''' FnShowMsgPage()
    Private Sub ProcEditAction()
        Try
            Select Case FnRetValues()
                Case "-1"

                    FnRetriveFromDs()

                    ' Records already marked modified get the extra toolbar entries "D|Y:P|Y:"
                    ' inserted after the action code.
                    If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
                    Else
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    End If
                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)

                    ' This runs after FnShowNonKeyFlds and FnEnableBtnCtls so that the disabling
                    ' is not undone by them.
                    If HDNDisableAll.Value = "Y" Then
                        FnEnableCtls(False)
                        FnEnableSubCtls(False)
                    End If
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure handles the Add button functionalty.
    ''' </summary>
    ''' <remarks>
    ''' This method calls the procedure which either calls the 
    ''' desired dollar message or dollar error message .
    ''' 
    ''' </remarks>
    ''' Calls Function(s)
    ''' FnClearParentFrmCtls()
    ''' FnClearCtls()
    ''' FnRetValues()
    ''' FnShowMsgPage()
    ''' 
    Private Sub ProcAddAction()
        Try


            Select Case FnRetValues()
                Case "-1"

                    ' The form is blanked before FnRetriveFromDs, so only freshly fetched values
                    ' appear. The key fields are kept for the next postback, while the non-key
                    ' fields are cleared.
                    If Not IsChildPage Then FnClearParentFrmCtls()
                    FnClearCtls()
                    FnRetriveFromDs()

                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("ClrKeyFlds") = False
                    ViewState("ClrNonKeyFlds") = True

                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)

            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the main screen within the corresponding parent window
    ''' </summary>
    ''' <remarks>
    ''' This method functions both for main page and child page opening
    ''' </remarks>
    Private Sub ProcMainPgOpenAction()

        Try

            Dim StrModId, StrScrCode, StrMnuPg, StrAcr As String

            ' The hidden value is read as parts 1 to 4: module id, screen code, menu page and
            ' access rights. These become MID, SCR, MPT and ACR in the query string.
            StrModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrScrCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            StrMnuPg = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

            Select Case FnRetValues()
                Case "-1"
                    'Save entity collection and dataset before opening the page
                    AsgnEntColintoStorage()
                    AsgnDsfldsintoSession()
                    ViewState("DoLdCMenu") = "Y"

                    If IsChildPage Then
                        ' Passing False to Response.Redirect does not end the response, so the
                        ' rest of the page lifecycle still runs after this call. Only child pages
                        ' add CHILD=YES.
                        Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrModId & "&SCR=" & StrScrCode & "&MPT=" & StrMnuPg & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                    Else
                        Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrModId & "&SCR=" & StrScrCode & "&MPT=" & StrMnuPg & "&SCRTYP=" & StrScrType, False)
                    End If

                Case Else
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)
                    ' A failed open records "N" so that the child menu is not loaded for this
                    ' state.
                    ViewState("DoLdCMenu") = "N"

            End Select
        Catch

            Throw
        End Try

    End Sub

    ''' <summary>
    ''' This procedure calls the effective corresponding page
    ''' </summary>
    ''' <remarks>
    ''' This procedure calls the effective corresponding page
    ''' </remarks>
    '''       Calls procedure
    '''         FnRetriveFromDs()
    '''         FnShowNonKeyFlds()
    '''         FnEnableBtnCtls()
    ''' 
    Private Sub ProcViewPgOpenAction()
        Try

            ' ToolTxt is forced to "V" before FnChangeToPreTBAction runs and before it is prefixed
            ' to HdnDynTlBrChange.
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

    ''' <summary>
    ''' This procedure sets the edit-box to it's current visible-state
    ''' </summary>
    ''' <remarks>
    ''' This method sets the edit-box to it's current visible-state
    ''' </remarks>
    Private Sub FnChangeToPreTBAction()
        Dim StrScr As String
        Dim StrScrTyp As String

        Try
            ' An empty string compares equal to Nothing here, so an empty ScrType falls back to
            ' blnHasChildPage. The result is always "Y" or "N".
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If

            End If

            ' The screen type is mirrored into a hidden field so that the client sees the same "Y"
            ' or "N" that is passed to the toolbar script.
            HdnScrType.Value = Trim(StrScrTyp)

            StrScr = "<SCRIPT language='javascript'>" & _
                "objTB.Build('" & Trim(StrScrTyp) & "');" & _
                "objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');" & _
                "</SCRIPT>"

            ' The script calls objTB.Build and objTB.fnChangeTBBtn, so the rendered page must
            ' define objTB before startup scripts run.
            RegisterStartupScript("ChangeToPreTBAction", StrScr)


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This procedure calls the focus-control
    ''' </summary>
    ''' <remarks>
    ''' This method calls the focus-control
    ''' </remarks>
    Private Sub SetFocus(ByVal ctrl As String)
        Dim StrScr As String

        Try

            ' The element with this id must exist on the rendered page. Otherwise getElementById
            ' returns null and the script fails. Disabled controls are left without focus.
            StrScr = "<SCRIPT language='javascript'>" & _
            "if (document.getElementById('" & ctrl & "').disabled == false)" & _
            "{document.getElementById('" & ctrl & "').focus()};" & _
            "</SCRIPT>"
            RegisterStartupScript("focus", StrScr)

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "OM Task, Menu and Report Procedures : "

    ''' <summary>
    ''' This Procedure Calls the Common JS Function For OM_TaskxmlGroup (TransXML)
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrScript As String

            ' strTaskGroup is inserted unchanged as the whole script body, so callers must pass
            ' complete, valid JavaScript.
            StrScript = "<SCRIPT language='javascript'>" & _
                    "" & strTaskGroup & "" & _
                    "</SCRIPT>"
            ' The two keys differ so that a normal task script and a default one can both be
            ' emitted in the same response.
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure Clears the Dataset Fields that are created for TBLOMTASK Table
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try
            Dim i As Integer
            Dim RowFlds As DataRow
            ' Rows are kept and only their behavior columns are blanked, so the row count and
            ' order of TBLOMTASK stay unchanged. The table must exist in dsFlds.
            For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                RowFlds = dsFlds.Tables("TBLOMTASK").Rows(i)
                RowFlds("CTLID") = ""
                RowFlds("ENABLE") = ""
                RowFlds("VISIBLE") = ""
                RowFlds("READONLY") = ""
                RowFlds("ROWHIDE") = ""
                RowFlds("CLEARCTL") = ""
                RowFlds("FOCUSTOCTRL") = ""
                RowFlds = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure assigns the captions from the DataView to the page control captions in the xml document
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim StrPrefix As String
        Try
            StrPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim StrPutId As String
            Dim strXPath As String
            Dim nodeTbro As XmlNode
            Dim nodelist As XmlNodeList
            Dim i As Integer

            For i = 0 To DView.Count - 1
                StrPutId = Mid(DView(i)("Name"), StrPrefix.Length + 2)
                strXPath = "DETAIL/Table[PageCtlName='" & StrPutId & "']/PageCtlName"
                nodeTbro = xmlDoc.SelectSingleNode(strXPath)

                ' Captions are updated only for controls that have a matching PageCtlName and a
                ' PageCtlCaption sibling. Only the first match is used.
                If Not IsNothing(nodeTbro) Then
                    nodelist = nodeTbro.ParentNode.SelectNodes("PageCtlCaption")
                    If nodelist.Count > 0 Then
                        nodelist.Item(0).InnerText = DView(i)("Value")
                    End If
                End If
            Next i
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure returns the Menu List Child Menus
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try

            Dim dsOMenu As New DataSet
            Dim dr As DataRelation
            Dim i As Integer, StrMnuId As String, menuXmlName As String
            Dim xmlDoc As New System.Xml.XmlDocument

            If Request.QueryString("MID") <> "" Then
                StrMnuId = Request.QueryString("MID")
            Else
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            'passed value in String is built as: UserId+ScrCode+Date+Time
            dsOMenu = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " _
                            + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMnuId, Session("evJobRole"))

            dsOMenu.DataSetName = "menubars"
            'Code added to handle null values
            If dsOMenu.Tables.Count > 0 Then
                dsOMenu.Tables(0).TableName = "menus"
                ' A first column named "Exit" marks that no menu is to be shown, so the menu is
                ' hidden and nothing further is built.
                If dsOMenu.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If

            If dsOMenu.Tables.Count > 1 Then
                ' An empty second table also hides the menu. This return happens before any
                ' relation is added, so no constraint is checked on empty data.
                If dsOMenu.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                dsOMenu.Tables(1).TableName = "items"
                ' With createConstraints True, the parent column (menus column 0) must hold unique
                ' values and every child key must match a parent row, or Relations.Add throws.
                ' Nested = True makes GetXml write each item inside its menu element.
                dr = New DataRelation("items", dsOMenu.Tables(0).Columns(0), dsOMenu.Tables(1).Columns(0), True)
                dsOMenu.Relations.Add(dr)
                dr.Nested = True
            End If

            ' Table 1, first named "items" above, is renamed here to "items1", but the relation
            ' names stay as they were. Each level links column 1 of table i to column 0 of table
            ' i+1, so deeper tables must keep that column layout.
            For i = 1 To dsOMenu.Tables.Count - 1
                dsOMenu.Tables(i).TableName = "items" & i
                If i + 1 <= dsOMenu.Tables.Count - 1 Then
                    dr = New DataRelation("items" & i, dsOMenu.Tables(i).Columns(1), dsOMenu.Tables(i + 1).Columns(0), True)
                    dsOMenu.Relations.Add(dr)
                    dr.Nested = True
                End If
            Next

            menuXmlName = dsOMenu.GetXml

            If dsOMenu.Tables.Count > 1 Then
                For i = 1 To dsOMenu.Tables.Count - 1
                    ' Every level is renamed back to a single tag. With three tables, <items1> and
                    ' <items2> both become <items>. The closing ">" keeps "<items1>" from matching
                    ' "<items10>".
                    menuXmlName = Replace(menuXmlName, "<items" & i & ">", "<items>")
                    menuXmlName = Replace(menuXmlName, "</items" & i & ">", "</items>")
                Next
            End If

            ' Nothing is loaded when the call returned no tables, so Xml2 keeps its previous
            ' document and visibility.
            If dsOMenu.Tables.Count > 0 Then
                xmlDoc.LoadXml(menuXmlName)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This Procedure Generates the report
    ''' </summary>
    ''' <remarks>
    '''  
    ''' </remarks>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim strGenRpt As String
            ' The path is placed inside a JavaScript string literal, so each backslash is doubled.
            ' For example, C:\r\a.rpt becomes C:\\r\\a.rpt.
            StrReportPath = StrReportPath.Replace("\", "\\")
            strGenRpt = "<script language='javascript'>" & _
                        "window.open('" & StrReportPath & "','OpenReport'," & _
                      "'width=450,height=400,menubar=yes," & _
                                      "resizable=yes,status=no,location=no," & _
                                      "titlebar=no,scrollbars=yes,modal=yes')" & _
                        "</script>"

            RegisterStartupScript("OpenReport", strGenRpt)
        Catch
            Throw
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' This procedure assigns the values to labels and columns as applicable for the labels in xml and column in TBLCOLUMNDEF table in dataset 
    ''' </summary>
    ''' <remarks>
    ''' This method assigns the values to labels and columns as applicable in xml and TBLCOLUMNDEF table in dataset 
    ''' </remarks>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim StrModId As String
            StrModId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each caption takes a default English text, a control key and a resource read under
            ' the key module id + "_" + control key. For example, module M gives M_BrID for the
            ' branch label.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Miscellaneous Business Operation", "PGCaption", objTdll.FNReadResource(StrModId & "_PGCaption", strlang, "CAPTION"))
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrModId & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrModId & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrModId & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrModId & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrModId & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrModId & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrModId & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrModId & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrModId & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrModId & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrModId & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrModId & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrModId & "_IsRvrsl", strlang, "CAPTION"))

        Catch

            Throw
        End Try
    End Sub
End Class
End Namespace
