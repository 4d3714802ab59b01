' Drives the toolbar actions of a transaction entry page, along with the helpers that write client
' script, build a child menu and set captions. Each action calls one data routine (save, retrieve,
' execute, print or delete). If that routine returns "-1", the action reloads the controls with
' FnRetriveFromDs and puts the current ToolTxt code and "#" in front of HdnDynTlBrChange. It then
' sets the ViewState flags ClrKeyFlds and ClrNonKeyFlds, which ProcClearAction reads later, and
' shows a message page. Any other result shows the message page with the current toolbar code
' instead. Script helpers register startup blocks under fixed keys, so only the first registration
' per key in a request takes effect.
Imports System.Data
Imports System.Xml
Imports System.DateTime
Imports System.Web.UI.Page
Imports WELNONO.FAS.OM
Imports WELNONO.FAS.DAL
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports System.Web.UI.WebControls


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CPV
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Saves the record as a draft. On success it reloads the form, marks both key and non-key
    ''' fields for clearing by ProcClearAction, and shows message code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim StrSave As Object
            StrSave = FnSaveValues()
            ' The result is an Object compared late-bound with the string "-1". Any other value is
            ' a failure and shows the message page with the trimmed current toolbar code and
            ' False.
            If StrSave <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' The current toolbar code is prefixed onto the toolbar state. For example,
                ' ToolTxt "S" and an existing value "abc" give "S#abc".
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record's history and keeps the loaded values, since both clear flags are False.
    ''' Non-key fields are shown with (False, True), buttons are enabled and focus goes to txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim StrGetHistory As Object
            StrGetHistory = FnGetHistoryValues()
            If StrGetHistory <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same path as ProcGetHistoryAction, except non-key fields are shown with (True, True) and no
    ''' focus script is registered.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim StrGetDraft As Object
            StrGetDraft = FnGetDraftValues()
            If StrGetDraft <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads an unauthorised record for display. Key and sub-key controls are also disabled, so the
    ''' identifying fields cannot be changed while it is shown.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim StrGetUnauthorised As Object
            StrGetUnauthorised = FnGetUnauthorised()
            If StrGetUnauthorised <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same save path as ProcDraftAction and differs only in the success message code
    ''' "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim StrSave As Object
            StrSave = FnSaveValues()
            If StrSave <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same save path as ProcDraftAction, with success message code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim StrSave As Object
            StrSave = FnSaveValues()
            If StrSave <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves, then on success sends the entity and field data to an external interface before
    ''' reloading the form and showing message code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try

            Dim StrSave As Object
            StrSave = FnSaveValues()
            If StrSave <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)

            Else
                ''START Interface Calls for Confirm Action
                Dim arrTmp() As String
                ' The message XML is built from ColnEntVar, dsFlds and StrErrMsg. Element 0 of the
                ' reply is a reference or "NO", and element 1 is a caption to look for in the
                ' return message.
                arrTmp = objOMan.FnLSASMSG(objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg), blnAllowOverride)
                If arrTmp(0) <> "NO" Then
                    Dim strCaption As String
                    strCaption = arrTmp(1).ToString
                    ' Every occurrence of the caption in StrRtnErrMsg gets the reference appended.
                    ' For example, caption "Saved" and reference "77" give "Saved - LS AS
                    ' Reference No :77".
                    StrRtnErrMsg = StrRtnErrMsg.Replace(strCaption, strCaption & " - LS AS Reference No :" & arrTmp(0).ToString)
                End If
                ''END Interface Calls for Confirm Action
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs the execute routine. Unlike the save actions, it does not reload controls, change the
    ''' toolbar state or touch the clear flags, so the form stays as it was.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim StrExecute As Object
            StrExecute = FnExecuteValues()
            If StrExecute <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success opens the report whose URL is in the first row of TBLCONTROLDEF, so that table
    ''' must hold at least one row. Focus then returns to the first control.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim StrPrint As Object
            StrPrint = FnPrintValues()
            If StrPrint <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                With dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(CStr(.Item("URL")))
                End With
                FnFocusToFirstCtl()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the record, reloads the form and shows message code "D". The clear flags are left as
    ''' the previous action set them, so a later ProcClearAction follows that earlier choice.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim StrDelete As Object
            StrDelete = FnDeleteValues()
            If StrDelete <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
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

    ''' <summary>
    ''' Resets the page to its empty state. Status bar texts and their matching entity values are
    ''' blanked, the child menu is hidden, both clear flags are set, and the stored focus target and
    ''' OM task group are dropped.
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            If IsChildPage = False Then
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If
            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)
            Xml2.Visible = False
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen id (the second hidden page value) followed by
            ' "PrntTlBarAXN".
            Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
            FnChangeColValues("evTaskName", "", False)

            ' Non-key controls, the dataset and key controls are cleared first; the non-key fields
            ' are then hidden by passing False.
            FnClearCtls()
            FnClearDataset()
            FnClearKeyCtls()
            FnShowNonKeyFlds(False, True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Clears fields according to the flags the last action left in ViewState. Key fields are
    ''' handled before non-key fields.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus is moved only if no "focus" script was registered earlier in the request,
                ' so a target set by SetFocus takes precedence.
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If Not IsStartupScriptRegistered("focus") Then
                    FnFocusToFirstCtl()
                End If
            End If
            ' The dataset is cleared whatever the flags say.
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Retrieves a record for editing and shows non-key fields with buttons enabled. Both clear
    ''' flags are False so the loaded values survive a later clear.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim StrEdit As Object
            StrEdit = FnRetValues()
            If StrEdit <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' When the record is marked as modified, an extra fixed segment is placed right
                ' after the "#" in the toolbar state.
                If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:P|Y:" & HdnDynTlBrChange.Value
                Else
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                End If
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
                ' With HDNDisableAll set to "Y", the record is still displayed, but all main and
                ' sub controls are disabled after loading.
                If HDNDisableAll.Value = "Y" Then
                    Call FnEnableCtls(False)
                    Call FnEnableSubCtls(False)
                End If
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new entry. The parent form and the page controls are cleared before
    ''' FnRetriveFromDs, so the retrieved values are laid over an empty form.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim StrAdd As Object
            StrAdd = FnRetValues()
            If StrAdd <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                FnClearCtls()
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                ' Keys are kept but entered details are marked for clearing, so a later
                ' ProcClearAction keeps the key fields and empties the rest.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = True
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the main page for the retrieved record. The hidden value holds the menu id, screen id,
    ''' MPT and ACR at positions 1 to 4.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim StrMnuId As String
            Dim strScrID As String
            Dim strMptID As String
            Dim StrAcr As String
            Dim StrOpen As Object
            StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            strScrID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            strMptID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            StrAcr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            StrOpen = FnRetValues()
            If StrOpen <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                ViewState("DoLdCMenu") = "N"
            Else
                ' On success the entity collection and dataset are stored first so that they are
                ' available to the redirected page, and DoLdCMenu is set to "Y".
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
                ViewState("DoLdCMenu") = "Y"
                If IsChildPage = True Then
                    ' Redirect is called with False, so the current response is not ended at this
                    ' point. Only child pages get CHILD=YES added to the query string.
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & strScrID & "&MPT=" & strMptID & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
                Else
                    Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & StrMnuId & "&SCR=" & strScrID & "&MPT=" & strMptID & "&SCRTYP=" & StrScrType, False)
                End If

            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the loaded record read-only. It forces the toolbar code to "V", rebuilds the toolbar,
    ''' disables main and sub controls, enables buttons and focuses txtGetIt.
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

    ''' <summary>
    ''' The screen type comes from ViewState("ScrType") when that is set, and otherwise is "Y" or
    ''' "N" depending on blnHasChildPage. It is stored in HdnScrType and passed to objTB.Build and
    ''' objTB.fnChangeTBBtn in a startup script.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim StrScrTyp As String
            Dim StrBuildToolBar As String
            If ViewState("ScrType") <> Nothing Then
                StrScrTyp = ViewState("ScrType")
            Else
                If blnHasChildPage Then
                    StrScrTyp = "Y"
                Else
                    StrScrTyp = "N"
                End If
            End If
            HdnScrType.Value = Trim(StrScrTyp)
            StrBuildToolBar = "<SCRIPT language='javascript'>objTB.Build('" & Trim(StrScrTyp) & "');objTB.fnChangeTBBtn('" & Trim(StrScrTyp) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", StrBuildToolBar)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The script focuses the element only when it is not disabled. The "focus" key is the one
    ''' ProcClearAction checks before moving focus itself.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim StrStartScript As String
            StrStartScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            RegisterStartupScript("focus", StrStartScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' strTaskGroup is inserted as raw script text. The two keys let a task registered with
    ''' IsFromPB True and one registered without it both run in the same request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim StrStartScript As String
            StrStartScript = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", StrStartScript)
            Else
                RegisterStartupScript("DefaultOMTask", StrStartScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks seven task columns in every row of TBLOMTASK while keeping the rows. The table must
    ''' exist in dsFlds.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim indx As Integer
        Try
            With dsFlds.Tables("TBLOMTASK")
                For indx = 0 To .Rows.Count - 1
                    With .Rows(indx)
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
    ''' <summary>
    ''' Copies captions from DView into the page XML. Each Name has the menu id and one separator
    ''' character stripped off. For example, menu id "M01" (length 3) and Name "M01_Narration" give
    ''' Mid from position 5, which is "Narration".
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim indx As Integer
            Dim childNodes As XmlNodeList
            Dim TargetNode As XmlNode
            Dim lenreplace, pgId As String
            lenreplace = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            For indx = 0 To DView.Count - 1
                pgId = "DETAIL/Table[PageCtlName='" & Mid(CStr(DView.Item(indx).Item("Name")), lenreplace.Length + 2) & "']/PageCtlName"
                TargetNode = xmlDoc.SelectSingleNode(pgId)
                ' Rows with no matching PageCtlName, or with no PageCtlCaption sibling, are
                ' skipped; otherwise only the first caption node is overwritten.
                If Not IsNothing(TargetNode) Then
                    childNodes = TargetNode.ParentNode.SelectNodes("PageCtlCaption")
                    If childNodes.Count > 0 Then
                        childNodes.Item(0).InnerText = CStr(DView.Item(indx).Item("Value"))
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the child menu XML for Xml2 from a dataset of chained tables. The menu id comes from
    ''' the query string, or from hidden value position 1 when the query string has none.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim objDataset As DataSet = New DataSet
            Dim dr As DataRelation
            Dim TblCnt As Integer
            Dim StrMnuID As String
            Dim xmlstr As String
            Dim DocMenus As New XmlDocument
            Dim Ctr1, Ctr2 As Integer
            If Request.QueryString("MID") <> "" Then
                StrMnuID = Request.QueryString("MID")
            Else
                StrMnuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, the screen id, today's date in
            ' Global_asax.DateFormat, two spaces and the current time of day.
            objDataset = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrMnuID, Session("evJobRole"))
            objDataset.DataSetName = "menubars"
            If objDataset.Tables.Count > 0 Then
                objDataset.Tables(0).TableName = "menus"
                ' A first column named "Exit", or an empty second table, hides the menu and stops
                ' without loading XML.
                If objDataset.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If objDataset.Tables.Count > 1 Then
                If objDataset.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                objDataset.Tables(1).TableName = "items"
                ' Links the first column of table 0 to the first column of table 1. With
                ' constraints on, data that breaks the key rules throws here.
                dr = New DataRelation("items", objDataset.Tables(0).Columns(0), objDataset.Tables(1).Columns(0), True)
                objDataset.Relations.Add(dr)
                ' Nested relations make GetXml write child rows inside their parent elements,
                ' which gives the menu its tree shape.
                dr.Nested = True
            End If
            TblCnt = objDataset.Tables.Count - 1
            ' Tables 1 to n are renamed items1 to itemsN, and each is linked by its second column
            ' to the first column of the next table; the last table gets no link. For example,
            ' three tables become menus, items1 and items2.
            For Ctr1 = 1 To TblCnt
                objDataset.Tables(Ctr1).TableName = "items" & CStr(Ctr1)
                If (Ctr1 + 1) <= (objDataset.Tables.Count - 1) Then
                    dr = New DataRelation("items" & CStr(Ctr1), objDataset.Tables(Ctr1).Columns(1), objDataset.Tables(Ctr1 + 1).Columns(0), True)
                    objDataset.Relations.Add(dr)
                    dr.Nested = True
                End If
            Next
            xmlstr = objDataset.GetXml()

            If objDataset.Tables.Count > 1 Then
                TblCnt = objDataset.Tables.Count - 1
                For Ctr2 = 1 To TblCnt
                    ' Each numbered tag is turned back into a plain items tag so every nesting
                    ' level uses one element name. The closing ">" in the search text keeps items1
                    ' from matching items10.
                    xmlstr = Replace(xmlstr, "<items" & CStr(Ctr2) & ">", "<items>")
                    xmlstr = Replace(xmlstr, "</items" & CStr(Ctr2) & ">", "</items>")
                Next
            End If
            ' With no tables at all, Xml2 keeps its previous document and visibility.
            If objDataset.Tables.Count > 0 Then
                DocMenus.LoadXml(xmlstr)
                Xml2.Document = DocMenus
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Backslashes are doubled so the path survives inside the script's string literal. For
    ''' example, "Rpt\a.rpt" becomes "Rpt\\a.rpt" and opens in a window named OpenReport.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            Dim StrCallYourFunction As String
            StrReportPath = StrReportPath.Replace("\", "\\")
            StrCallYourFunction = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
            RegisterStartupScript("OpenReport", StrCallYourFunction)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label from FnAsgnCaptn, passing the page XML, an English default, a field key, and
    ''' a resource looked up as the menu id, "_" and the key in strlang. An empty page caption falls
    ''' back to the product name for the menu id.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim StrPgCaptn As String
            Dim StrCaption As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            StrPgCaptn = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(StrCaption & "_PGCaption", strlang, "CAPTION"))
            If StrPgCaptn = "" Then
                LTXTPGCaption.Text = ObjDAL.FnGetPrdName(StrCaption)
            Else
                LTXTPGCaption.Text = StrPgCaptn
            End If
            LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(StrCaption & "_BusnDt", strlang, "CAPTION"))
            LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(StrCaption & "_FASTxnID", strlang, "CAPTION"))
            LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(StrCaption & "_BrID", strlang, "CAPTION"))
            LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(StrCaption & "_PrdID", strlang, "CAPTION"))
            LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(StrCaption & "_AcctID", strlang, "CAPTION"))
            LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(StrCaption & "_GlHeadID", strlang, "CAPTION"))
            LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(StrCaption & "_TxnType", strlang, "CAPTION"))
            LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(StrCaption & "_TxnCyID", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(StrCaption & "_Narration", strlang, "CAPTION"))
            LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(StrCaption & "_DrAmt", strlang, "CAPTION"))
            LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(StrCaption & "_CrAmt", strlang, "CAPTION"))
            LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(StrCaption & "_ValueDt", strlang, "CAPTION"))
            LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(StrCaption & "_IsRvrsl", strlang, "CAPTION"))

        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
