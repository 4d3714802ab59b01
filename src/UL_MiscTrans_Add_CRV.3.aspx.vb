' Code-behind for a transaction entry page that carries out toolbar actions and builds page
' furniture. Most action handlers call a data routine such as FnSaveValues or FnRetValues, which
' returns "-1" on success; any other result shows the message page with the current ToolTxt code
' and stops. On success the handlers usually reload controls from the dataset, prepend ToolTxt and
' "#" to HdnDynTlBrChange, and set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which
' ProcClearAction later reads to decide which fields to wipe. Client-side effects such as focus,
' the report window and the toolbar rebuild are sent as startup scripts under fixed keys, and
' ProcClearAction checks the "focus" key before setting its own focus. The remaining routines
' build the child menu XML shown in Xml2 and fill label captions from resources.
#Region "Import"

Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.DataRow
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports WELNONOFRW
Imports WELNONO.FAS.OM
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTDeveloper
#End Region

Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRV
    Inherits System.Web.UI.Page

    '************************************************************************************************
    'Class/Function Level Variables
    '************************************************************************************************

    '^End Of Declaration^

    '************************************************************************************************
    'Description    :   Draft Button Click Action.
    '************************************************************************************************

    Private Sub ProcDraftAction()

        Try

            ' FnSaveValues signals success with "-1". Any other value is a failure, and the
            ' message page is shown with the current toolbar code instead of a fixed action code.
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                FnRetriveFromDs()
                ' The toolbar code is prepended and separated by "#". For example, ToolTxt "F"
                ' with an existing value "X" gives "F#X".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Both flags are set to True so that the next Clear action wipes both key and
                ' non-key fields after a successful draft save.
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                ' HdnErrMsgTxt is set to "-1" before the message page is shown with the success
                ' code "F" and True, matching the other save-based actions.
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)

            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Draft Button Click Action^


    '************************************************************************************************
    'Description    :   Get History Button Click Action.
    '************************************************************************************************

    Private Sub ProcGetHistoryAction()

        Try

            ' On success the record stays on screen. Both clear flags are set to False, so a later
            ' Clear leaves key and non-key fields untouched.
            If FnGetHistoryValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                ' This passes False as the first argument, where Get Draft and Edit pass True.
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)

                ' This registers the "focus" script, so ProcClearAction's own focus fallback is
                ' skipped later in the same request.
                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Get History Button Click Action^


    '************************************************************************************************
    'Description    :   Get Draft Button Click Action.
    '************************************************************************************************

    Private Sub ProcGetDraftAction()

        Try


            ' Unlike Get History, no focus script is registered here, so ProcClearAction may still
            ' move focus in the same request.
            If FnGetDraftValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Get Draft Button Click Action^

    '************************************************************************************************
    'Description    :   Get Unauthorised Button Click Action.
    '************************************************************************************************

    Private Sub ProcGetUnauthorised()

        Try


            ' After loading, the key and sub-key controls are disabled but the buttons are
            ' enabled. The fetched record is shown with its keys locked.
            If FnGetUnauthorised() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, False)

                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)

                SetFocus("txtGetIt")
            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Get Unauthorised Button Click Action^


    '************************************************************************************************
    'Description    :   Approval Button Click Action.
    '************************************************************************************************

    Private Sub ProcApprovalAction()

        Try
            ' This follows the same path as the draft save; only the success code passed to the
            ' message page differs ("AP").
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try


    End Sub
    '^End Of Approval Button Click Action^


    '************************************************************************************************
    'Description    :   Reject Click Action.
    '************************************************************************************************

    Private Sub ProcRejectAction()

        Try


            ' This is identical to the approval path except for the success code "R".
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)

                Exit Sub
            Else


                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try

    End Sub
    '^End Of Reject Click Action^


    '************************************************************************************************
    'Description    :   Confirm Click Action.
    '************************************************************************************************

    Private Sub ProcConfirmAction()

        Try
            Dim arrMsg() As String
            Dim AckMsg As String
            ' After a successful save, an XML message built from ColnEntVar, dsFlds and StrErrMsg
            ' is sent through objOMan.FnLSASMSG, and the reply is used to annotate the returned
            ' message.
            If FnSaveValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                arrMsg = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                ' A first element of "NO" means there is nothing to add. Otherwise element 1 is
                ' text to locate in StrRtnErrMsg and element 0 is appended as the reference
                ' number, so the reply needs at least two elements.
                If arrMsg(0) <> "NO" Then
                    AckMsg = arrMsg(1).ToString
                    ' For example, an AckMsg of "Saved" with element 0 of "123" turns "Saved" into
                    ' "Saved - LS AS Reference No :123". If AckMsg does not occur in StrRtnErrMsg,
                    ' the message is unchanged.
                    StrRtnErrMsg = StrRtnErrMsg.Replace(AckMsg, AckMsg & " - LS AS Reference No :" & arrMsg(0).ToString)
                End If

                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try

    End Sub
    '^End Of Confirm Click Action^

    '************************************************************************************************
    'Description    :   Execute Click Action.
    '************************************************************************************************

    Private Sub ProcExecuteAction()

        Try
            ' Unlike the save-based actions, success here neither reloads from the dataset nor
            ' touches HdnDynTlBrChange or the clear flags, so the screen keeps its current state.
            If FnExecuteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else


                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try

    End Sub
    '^End Of Execute Click Action^


    '************************************************************************************************
    'Description    :   Print Click Action.
    '************************************************************************************************

    Private Sub ProcPrintAction()

        Try
            ' The report URL is read from the first row of TBLCONTROLDEF, so that table must hold
            ' at least one row; otherwise the error is rethrown.
            If FnPrintValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(.Item("URL"))
                End With

                FnFocusToFirstCtl()

            End If
        Catch
            Throw
        End Try

    End Sub
    '^End Of Print Click Action^


    '************************************************************************************************
    'Description    :   Delete Click Action.
    '************************************************************************************************

    Private Sub ProcDeleteAction()

        Try
            ' On success the clear flags are not changed, so a later Clear acts on whatever values
            ' the previous action left in ViewState.
            If FnDeleteValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else


                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If

        Catch
            Throw

        End Try

    End Sub
    '^End Of Delete Click Action^


    '************************************************************************************************
    'Description    :   Cancel Click Action.
    '************************************************************************************************

    Private Sub ProcCancelAction()

        Try


            ' Parent-frame controls are cleared only when this page is not running as a child
            ' page.
            If Not IsChildPage Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            ' Each status label is blanked both on screen and in the entity collection via
            ' FnChangeColValues, keeping the two in step.
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            ' Both flags are set to True so that any following Clear wipes everything, and any
            ' stored focus target is dropped.
            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing

            ' The session key is the second field of HdnPageQryStrVal followed by "PrntTlBarAXN",
            ' so only this screen's stored toolbar action is cleared.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing

            Me.ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)

            ' Controls, dataset and keys are cleared last, after all the stored state above has
            ' been reset.
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()

            FnShowNonKeyFlds(False, True)

        Catch
            Throw
        End Try

    End Sub
    '^End Of Cancel Click Action^


    '************************************************************************************************
    'Description    :   Clear Click Action.
    '************************************************************************************************

    Private Sub ProcClearAction()

        Try

            ' The flag is compared late-bound against True, so a flag that was never set does not
            ' trigger a clear.
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If Not IsChildPage Then FnClearParentFrmKeyCtls()
                ' Focus moves to the first key control only if no "focus" script is already
                ' registered in this request. A focus set earlier, for example by SetFocus, takes
                ' precedence.
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstKCtl()
            End If

            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If Not IsChildPage Then FnClearParentFrmCtls()
                If Not IsStartupScriptRegistered("focus") Then FnFocusToFirstCtl()
            End If

            ' The dataset is cleared on every call, whatever the two flags say.
            FnClearDataset()

        Catch
            Throw
        End Try
    End Sub
    '^End Of Clear Click Action^


    '************************************************************************************************
    'Description    :   Edit Click Action.
    '************************************************************************************************

    Private Sub ProcEditAction()

        Try
            If FnRetValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                FnRetriveFromDs()

                ' When the record is marked modified, "D|Y" and "P|Y" are inserted after the "#",
                ' separated by ":". For example, ToolTxt "M" with an existing "X" gives
                ' "M#D|Y:P|Y:X".
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & "D|Y" & ":" & "P|Y" & ":" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)

                FnEnableBtnCtls(True)

                ' The disable check runs after the buttons are enabled, so a page with
                ' HDNDisableAll "Y" shows the record read-only while its buttons stay usable.
                If HDNDisableAll.Value = "Y" Then
                    FnEnableCtls(False)
                    FnEnableSubCtls(False)
                End If


            End If
        Catch
            Throw
        End Try

    End Sub
    '^End Of Edit Click Action^


    '************************************************************************************************
    'Description    :   Add Click  Action.
    '************************************************************************************************

    Private Sub ProcAddAction()

        Try

            ' Non-key controls are cleared before loading from the dataset, so any field
            ' FnRetriveFromDs does not fill starts empty.
            If FnRetValues() <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else

                If Not IsChildPage Then
                    FnClearParentFrmCtls()
                End If

                FnClearCtls()
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                ' Keys are kept but non-key fields are marked for clearing, so a later Clear
                ' resets the entry fields without losing the record's key.
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = True

                FnShowNonKeyFlds(True, True)

                FnEnableBtnCtls(True)

            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Add Click Action^


    '************************************************************************************************
    'Description    :   MainPage Open Click Action.
    '************************************************************************************************


    Private Sub ProcMainPgOpenAction()

        Try
            Dim Strmenucode, StrScrId, StrACr, StrMPt As String
            Dim ReturnValue As Object

            ' The hidden value holds delimited fields: 1 is the menu code, 2 the screen id, 3 MPT
            ' and 4 ACR. These are forwarded unchanged in the redirect query string.
            Dim StrPageQry = HdnPageQryStrVal.Value
            Strmenucode = FnRetPageHdnVal(StrPageQry, 1)
            StrScrId = FnRetPageHdnVal(StrPageQry, 2)
            StrMPt = FnRetPageHdnVal(StrPageQry, 3)
            StrACr = FnRetPageHdnVal(StrPageQry, 4)

            ' The result is held as Object, so the comparison with "-1" is late-bound.
            ReturnValue = FnRetValues()
            If ReturnValue <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ' DoLdCMenu records whether the child menu should be loaded: "N" on failure and
                ' "Y" once the data has been stored for the next page.
                Me.ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If

            ' The entity collection and dataset are stored before the redirect so the opened page
            ' can read them from storage and session.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            Me.ViewState("DoLdCMenu") = "Y"

            If IsChildPage Then
                ' The redirect passes False, so the response is not ended with a thread abort and
                ' the rest of the page lifecycle still runs. Child pages add CHILD=YES.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACr & "&MID=" & Strmenucode & "&SCR=" & StrScrId & "&MPT=" & StrMPt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrACr & "&MID=" & Strmenucode & "&SCR=" & StrScrId & "&MPT=" & StrMPt & "&SCRTYP=" & StrScrType, False)
            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of MainPage Open Click Action^

    '************************************************************************************************
    'Description    :   ViewPage Open Click Action.
    '************************************************************************************************

    Private Sub ProcViewPgOpenAction()

        Try

            ' ToolTxt is forced to "V" before the toolbar is rebuilt, so HdnDynTlBrChange below
            ' starts with "V#".
            ToolTxt.Value = "V"

            FnChangeToPreTBAction()

            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False

            FnShowNonKeyFlds(True, False)

            ' All entry controls are disabled while buttons stay enabled, giving a read-only view
            ' of the loaded record.
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            FnEnableBtnCtls(True)

            SetFocus("txtGetIt")

        Catch
            Throw
        End Try


    End Sub
    '^End Of ViewPage Open Click Action^

    '************************************************************************************************
    'Description    :   To clear the screen and set to Pre Trasaction Screen.
    '************************************************************************************************
    Private Sub FnChangeToPreTBAction()

        Try
            Dim StrScript, ScrTyp As String

            ' The screen type comes from ViewState when it is set. Otherwise it is "Y" if the page
            ' has a child page and "N" if not.
            If Me.ViewState("ScrType") <> Nothing Then
                ScrTyp = Me.ViewState("ScrType")
            ElseIf blnHasChildPage Then
                ScrTyp = "Y"
            Else
                ScrTyp = "N"
            End If
            HdnScrType.Value = Trim(ScrTyp)
            ' The same screen type is passed to objTB.Build and objTB.fnChangeTBBtn, and is also
            ' kept in HdnScrType for later postbacks.
            StrScript = "<SCRIPT language='javascript'>objTB." & "Build" & "('" & Trim(ScrTyp) & "');" & "objTB.fnChangeTBBtn('" & Trim(ScrTyp) & "');</SCRIPT>"

            RegisterStartupScript("ChangeToPreTBAction", StrScript)
        Catch
            Throw
        End Try

    End Sub
    '^End of FnChangeToPreTBAction ^

    '************************************************************************************************
    'Description	:  Sets the focus(cursor) to the control
    '************************************************************************************************
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim ScriptString As String

            ' The script focuses the control only when it is not disabled.
            ScriptString = "<SCRIPT language='javascript'>" & _
                           "if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()}" & _
                           ";" & "</SCRIPT>"
            ' The fixed key "focus" means only the first registration in a request takes effect.
            ' ProcClearAction checks this key before setting its own focus.
            RegisterStartupScript("focus", ScriptString)
        Catch
            Throw
        End Try

    End Sub
    '^End of Function^

    '************************************************************************************************
    'Description    :   Begin OM Task for Default value.
    '************************************************************************************************


    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)

        Try
            Dim ScriptString As String

            ' strTaskGroup is inserted verbatim as the script body, so the caller must pass
            ' complete JavaScript.
            ScriptString = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"

            ' Separate keys let one normal task script and one default task script both be emitted
            ' in the same request.
            If Not IsFromPB Then
                RegisterStartupScript("OMTask", ScriptString)
            Else
                RegisterStartupScript("DefaultOMTask", ScriptString)
            End If

        Catch
            Throw
        End Try

    End Sub
    '^End Of Procedure^

    '************************************************************************************************
    'Description    :   Clears the OMT task in a dataset.
    '************************************************************************************************
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)

        ' The dsFlds parameter hides the page-level dsFlds inside this routine. Every row of
        ' TBLOMTASK is kept, but its seven task columns are blanked, and the table must exist.
        Try
            Dim i As Integer
            With dsFlds
                For i = 0 To .Tables("TBLOMTASK").Rows.Count - 1
                    With .Tables("TBLOMTASK").Rows(i)
                        .Item("CTLID") = ""
                        .Item("ENABLE") = ""
                        .Item("VISIBLE") = ""
                        .Item("READONLY") = ""
                        .Item("ROWHIDE") = ""
                        .Item("CLEARCTL") = ""
                        .Item("FOCUSTOCTRL") = ""
                    End With
                Next
            End With
        Catch
            Throw
        End Try
    End Sub
    '^End Of Procedure^

    '************************************************************************************************
    'Description    :   Assign captions from resource file.
    '************************************************************************************************
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)

        ' The prefix is the first field of HdnPageQryStrVal and is used to strip the control names
        ' in the view.
        Dim cPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Dim xmlNDList As XmlNodeList
        Dim xmlNode As XmlNode
        Dim StrCapXpath As String
        Dim i As Integer
        Try


            For i = 0 To DView.Count - 1

                ' Mid starts at prefix length + 2, skipping the prefix and one separator
                ' character. For example, prefix "ABC" and name "ABC_Narration" give "Narration",
                ' which is matched against PageCtlName.
                StrCapXpath = "DETAIL" & "/Table[PageCtlName='" & _
                        Mid(CStr(DView(i)("Name")), cPrefix.Length + 2) & "']" & "/PageCtlName"

                xmlNode = xmlDoc.SelectSingleNode(StrCapXpath)

                ' Rows whose control name has no matching Table node are skipped. Where a node
                ' matches, only the first PageCtlCaption sibling is overwritten with the view's
                ' Value.
                If Not IsNothing(xmlNode) Then       'sel node
                    xmlNDList = xmlNode.ParentNode.SelectNodes("PageCtlCaption")
                    If xmlNDList.Count > 0 Then
                        xmlNDList.Item(0).InnerText = DView(i)("Value")

                    End If
                End If

            Next i

        Catch
            Throw
        End Try

    End Sub
    '^End Of Procedure^

    '************************************************************************************************
    'Description    :   Generate Child Menu Items.
    '************************************************************************************************
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Dim ObjDS As New DataSet
        Dim i, j As Integer
        Dim DtRel As DataRelation
        Dim strMenuCode, mXML As String
        Dim Doc As New XmlDocument


        Try
            'Added to Get Module default menuid when the Menu id was not passed from Caller Page
            If Request.QueryString("MID") <> "" Then
                strMenuCode = Request.QueryString("MID")
            Else
                strMenuCode = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If

            ' The first argument concatenates the user id, screen id, the formatted current date,
            ' two spaces and the time of day. The remaining arguments select the menu for this
            ' toolbar code, user, menu and job role.
            ObjDS = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), strMenuCode, Session("evJobRole"))

            ObjDS.DataSetName = "menubars"
            If ObjDS.Tables.Count > 0 Then
                ObjDS.Tables(0).TableName = "menus"

                ' A first column named "Exit" means no menu applies, so the menu control is hidden
                ' and nothing is built.
                If ObjDS.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If ObjDS.Tables.Count > 1 Then
                ' An empty second table also hides the menu and ends the routine.
                If ObjDS.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ObjDS.Tables(1).TableName = "items"
                ' The nested relation from table 0 column 0 to table 1 column 0 makes GetXml write
                ' items inside their menus element.
                DtRel = New DataRelation("items", ObjDS.Tables(0).Columns(0), ObjDS.Tables(1).Columns(0), True)
                ObjDS.Relations.Add(DtRel)
                DtRel.Nested = True

            End If

            ' Every table after the first is renamed items1, items2 and so on, and each is nested
            ' under the previous one via its column 1 to the next table's column 0. With three
            ' tables: menus, items1 holding items2.
            For j = 1 To ObjDS.Tables.Count - 1
                ObjDS.Tables(j).TableName = "items" & j
                If j + 1 <= ObjDS.Tables.Count - 1 Then
                    DtRel = New DataRelation("items" & j, ObjDS.Tables(j).Columns(1), ObjDS.Tables(j + 1).Columns(0), True)
                    ObjDS.Relations.Add(DtRel)
                    DtRel.Nested = True
                End If
            Next

            mXML = ObjDS.GetXml()

            If ObjDS.Tables.Count > 1 Then
                For j = 1 To ObjDS.Tables.Count - 1
                    ' The numbered element names are then folded back to "items", so every nesting
                    ' level uses the same tag. The ">" in the search text stops "items1" from
                    ' matching "items10".
                    mXML = Replace(mXML, "<items" & j & ">", "<items>")
                    mXML = Replace(mXML, "</items" & j & ">", "</items>")
                Next
            End If

            ' When no tables are returned, nothing is loaded and Xml2 keeps its current
            ' visibility.
            If ObjDS.Tables.Count > 0 Then
                Doc.LoadXml(mXML)
                Xml2.Document = Doc
                Xml2.Visible = True
            End If

        Catch
            Throw

        End Try
    End Sub

    '************************************************************************************************
    'Description    :   Procedure to generate reports.
    '************************************************************************************************
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Dim Str As String
        Try
            ' Backslashes are doubled so the path survives as a JavaScript string literal. For
            ' example, a\b becomes a\\b in the script, which JavaScript reads back as a\b.
            StrReportPath = StrReportPath.Replace("\", "\\")
            Str = "<script language='javascript'>window.open('" + StrReportPath + "','OpenReport'," & _
                            "'width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            ' The fixed "OpenReport" key means only one report window script is emitted per
            ' request.
            RegisterStartupScript("OpenReport", Str)

        Catch
            Throw
        End Try
    End Sub
    '^End of ProcGenerateRpt ^


    '************************************************************************************************
    'Description    :   Process to assign captions from resource file.
    '************************************************************************************************
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Dim StrCaption, PrdPrefix As String
        Try
            PrdPrefix = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each caption comes from FnAsgnCaptn, given the XML document, an English default, the
            ' control key and the resource entry named prefix_key. The page caption gets an empty
            ' default, so an empty result falls back to the product name from ObjDAL.
            StrCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(PrdPrefix & "_PGCaption", strlang, "CAPTION"))
            If StrCaption = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(PrdPrefix)
            Else
                LTXTPGCaption.Text = StrCaption
            End If
            ' The remaining labels follow the same pattern, each with a fixed English default
            ' passed as the second argument.
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(PrdPrefix & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(PrdPrefix & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(PrdPrefix & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(PrdPrefix & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(PrdPrefix & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(PrdPrefix & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(PrdPrefix & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(PrdPrefix & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(PrdPrefix & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(PrdPrefix & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(PrdPrefix & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(PrdPrefix & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(PrdPrefix & "_IsRvrsl", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
    '^End of ProcAsgnValToCaptn ^

End Class
End Namespace
