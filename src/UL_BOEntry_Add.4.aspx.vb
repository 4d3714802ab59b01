' Code-behind for an entry page that carries out its toolbar actions (cancel, clear, edit, add,
' open main page, open view page) and builds client scripts, the child menu XML and field
' captions. Cancel, Edit, Add and View set the ViewState flags ClrKeyFlds and ClrNonKeyFlds, and
' ProcClearAction later reads them to decide which fields to wipe. Edit, Add and main-page open
' only go on when FnRetValues returns "-1"; any other result shows the message page for the
' current ToolTxt action instead. Startup scripts are registered under fixed keys, and the "focus"
' key is shared between SetFocus and the focus checks in ProcClearAction.
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Imports WELNONOFRW.FRW.TTDeveloper


Namespace WELNONO
Partial Public Class UL_BOEntry_Add
    Inherits System.Web.UI.Page
#Region "Declarations"
#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Resets the page to its initial state. It sets both clear flags to True, so a later
    ''' ProcClearAction wipes key and non-key fields alike, and it hides non-key fields through
    ''' FnShowNonKeyFlds(False, True).
    ''' </summary>
    Private Sub ProcCancelAction()
        Try
            'clearing the controls data of textboxes,table row cell values
            'clear the focus and tbl-row cell and textbox values
            If IsChildPage = False Then
                ' Parent-form controls are cleared only when this page is not opened as a child.
                FnClearParentFrmCtls()
                FnClearParentFrmKeyCtls()
            End If

            sbRecStatus.InnerText = ""
            sbRecModifiedStatus.InnerText = ""
            sbModifiedBy.InnerText = ""
            sbModifiedDate.InnerText = ""

            ' The column values behind the four status spans are blanked too, so the spans and the
            ' stored values stay in step.
            FnChangeColValues("evRecStatus", "", False)
            FnChangeColValues("evRecModifiedStatus", "", False)
            FnChangeColValues("evModifiedBy", "", False)
            FnChangeColValues("evModifiedDate", "", False)

            Xml2.Visible = False

            Me.ViewState("ClrKeyFlds") = True
            Me.ViewState("ClrNonKeyFlds") = True
            Me.ViewState("FocusToCtrl") = Nothing
            ' The session key is the screen code followed by "PrntTlBarAXN", so setting it to
            ' Nothing drops the stored toolbar action for this screen only.
            Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) & "PrntTlBarAXN") = Nothing
            Me.ViewState("OMTaskGroup") = Nothing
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
    ''' What gets cleared depends on the flags left by the last action: after Cancel both blocks
    ''' run, after Add only the non-key block runs, and after Edit or View neither runs, so only the
    ''' dataset is cleared.
    ''' </summary>
    Private Sub ProcClearAction()
        'clearing the data of textboxes,table row cell values
        'also remove the earlier generated script for focus
        'after clear again focus to first control
        Try
            ' If the flag was never set, the late-bound comparison of Nothing with True is false
            ' and the key fields are left untouched.
            If Me.ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then FnClearParentFrmKeyCtls()
                ' A "focus" script is registered only if none exists yet. When key fields are
                ' cleared, focus goes to the first key control and the non-key block below skips
                ' its own focus call.
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstKCtl()
            End If
            If Me.ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then FnClearParentFrmCtls()
                If IsStartupScriptRegistered("focus") = False Then FnFocusToFirstCtl()
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected record for editing, and only when FnRetValues reports success with "-1".
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            'collect all the controls data and
            'retrieve the data from dataset and show
            Dim returnmsg
            returnmsg = FnRetValues()
            If returnmsg <> "-1" Then
                'code to display the proc error message coming from
                'the executed stored proc and database
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            ' FnRetriveFromDs runs after the success check, so controls are never filled after a
            ' failed retrieval.
            FnRetriveFromDs()
            ' The toolbar-change value gets the current action code and "#" as a prefix, plus
            ' "D|Y:" when the record's modified status is "Y". For example, with ToolTxt "A" and
            ' the hidden field "B", the result is "A#D|Y:B" or else "A#B".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            End If

            ' Both flags are False so a following Clear keeps the loaded record and only clears
            ' the dataset.
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            'enable disable table raws textbox
            FnEnableBtnCtls(True)
            ' HDNDisableAll = "Y" overrides the editing state: buttons stay enabled while all
            ' controls and sub-controls are disabled.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new entry after a successful FnRetValues. Non-key controls are cleared before the
    ''' dataset is read, so values from a previous record do not stay in fields the dataset leaves
    ''' empty.
    ''' </summary>
    Private Sub ProcAddAction()
        'retrieve the data from dataset and show
        'enable disable table raws textbox
        Try
            Dim returnmsg
            returnmsg = FnRetValues()
            If returnmsg <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If IsChildPage = False Then FnClearParentFrmCtls()
            FnClearCtls()
            FnRetriveFromDs()

            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value


            ' Key fields stay on a later Clear but non-key input is wiped, letting the user
            ' restart the entry under the same key.
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens another page and passes along four values read from HdnPageQryStrVal: the internal
    ''' MID, the screen, MPT and ACR.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try

            Dim mId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            Dim StrScr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr)
            Dim StrMpt As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrMpt)
            Dim StrAcr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrAcr)
            Dim strRetMsg
            strRetMsg = FnRetValues()
            If (strRetMsg <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' DoLdCMenu is set to "N" on failure and "Y" on success, recording whether the
                ' redirect path was reached.
                Me.ViewState("DoLdCMenu") = "N"
                Return
            End If
            ' Storage is cleared before the dataset fields go into session, so the next page sees
            ' only the values moved here.
            AsgnEntColintoStorage() 'clear all values from storage

            AsgnDsfldsintoSession() 'move remaining values to session for next page

            Me.ViewState("DoLdCMenu") = "Y"

            'below we are checking, if its child then open as child page. otherwise open with url
            If (IsChildPage = True) Then
                ' Redirect passes False for endResponse, so the current request is not aborted and
                ' the code after it still runs. CHILD=YES is appended only when this page is
                ' itself a child.
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & mId & "&SCR=" & StrScr & _
                    "&MPT=" & StrMpt & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName & "?ACR=" & StrAcr & "&MID=" & mId & "&SCR=" & StrScr & _
                  "&MPT=" & StrMpt & "&SCRTYP=" & StrScrType, False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current record read-only. ToolTxt is forced to "V" first, so the toolbar-change
    ''' prefix built below starts with "V#".
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
            Me.ViewState("ClrKeyFlds") = False
            Me.ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            ' Editable controls and sub-controls are disabled, while the buttons are re-enabled
            ' just after.
            FnEnableCtls(False)
            FnEnableSubCtls(False)
            'enable disable table raws textbox
            FnEnableBtnCtls(True)
            ' This registers the "focus" script, so a Clear in the same request skips its own
            ' focus calls.
            SetFocus("txtGetIt")

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Picks the toolbar type and tells the client toolbar object to rebuild with it. ViewState
    ''' ScrType takes priority; without it, the type is "Y" when blnHasChildPage is set and "N"
    ''' otherwise.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Try
            Dim strJavascript As String
            Dim strTBType As String

            ' An empty ScrType string equals Nothing in this comparison, so it falls through to
            ' the child-page test.
            If Me.ViewState("ScrType") <> Nothing Then
                strTBType = CType(Me.ViewState("ScrType"), String)
            ElseIf blnHasChildPage = True Then
                strTBType = "Y"
            Else
                strTBType = "N"
            End If

            ' The trimmed type is kept in HdnScrType and also embedded in both client calls, so
            ' server and client agree.
            HdnScrType.Value = Trim(strTBType)
            strJavascript = "<SCRIPT language='javascript'>" + _
                            "objTB.Build('" & Trim(strTBType) & "');" + _
                            "objTB.fnChangeTBBtn('" & Trim(strTBType) & "');" + _
                            "</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strJavascript)


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The generated script focuses the element only when it is not disabled, which avoids a client
    ''' error on disabled controls.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim Javascript As String
            Javascript = "<SCRIPT language='javascript'>" + _
                    "if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};" + _
                                         "</SCRIPT>"
            RegisterStartupScript("focus", Javascript)

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' The task-group text is wrapped as-is in a script block. The two keys let a regular task
    ''' script and a default one both be registered in the same request.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            Dim Script As String
            Script = "<SCRIPT language='javascript'>" + _
                                strTaskGroup + _
                                     "</SCRIPT>"
            If IsFromPB = False Then
                RegisterStartupScript("OMTask", Script)
            Else
                RegisterStartupScript("DefaultOMTask", Script)
            End If

        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Blanks seven per-row settings in every TBLOMTASK row but keeps the rows themselves. An empty
    ''' table gives a count of -1, so the loop does not run.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Try


            Dim intTaskDSCount As Integer = dsFlds.Tables("TBLOMTASK").Rows.Count - 1
            Dim intTblCount As Integer

            For intTblCount = 0 To intTaskDSCount
                Dim dr As DataRow = dsFlds.Tables("TBLOMTASK").Rows(intTblCount)
                dr.Item("CTLID") = ""
                dr.Item("ENABLE") = ""
                dr.Item("VISIBLE") = ""
                dr.Item("READONLY") = ""
                dr.Item("ROWHIDE") = ""
                dr.Item("CLEARCTL") = ""
                dr.Item("FOCUSTOCTRL") = ""
                dr = Nothing
            Next
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Copies caption values from the view into the caption XML. For each row, the control name is
    ''' found by dropping the page prefix plus one separator character.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Try
            Dim cntr As Integer
            Dim xNodes As XmlNodeList
            Dim xnode As XmlNode
            Dim xpath As String
            Dim strPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)

            For cntr = 0 To DView.Count - 1
                ' Mid starts at prefix length + 2. For example, with prefix "M1" and Name
                ' "M1_OppPrdId", it starts at position 4 and gives "OppPrdId".
                xpath = "DETAIL/Table[PageCtlName='" & Mid(DView(cntr).Item("Name"), strPrefix.Length + 2) & "']/PageCtlName"
                xnode = xmlDoc.SelectSingleNode(xpath)
                ' Rows with no matching PageCtlName are skipped, and only the first PageCtlCaption
                ' under the match is overwritten.
                If Not IsNothing(xnode) Then
                    xNodes = xnode.ParentNode().SelectNodes("PageCtlCaption")
                    If xNodes.Count > 0 Then
                        xNodes.Item(0).InnerText = DView(cntr).Item("Value")
                    End If
                End If
            Next cntr
        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Builds the nested child-menu XML for the Xml2 control, or hides the control when there is no
    ''' menu to show.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim ds As New DataSet
            Dim dRelation As DataRelation


            Dim tblCount As Integer
            Dim tblIndex As Integer

            Dim mId As String
            ' MID from the query string takes priority, and the hidden page value is used when it
            ' is empty.
            If (Request.QueryString("MID") <> "") Then
                mId = Request.QueryString("MID")
            Else
                mId = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            End If

            '------------------------------------------------------
            Dim exceXmlSTr As String
            Dim xmlDoc As New System.Xml.XmlDocument

            ' The first argument is the user id, the screen code, today's date in the global
            ' format, two spaces and the time of day, joined together.
            ds = ObjOmMgr.FnGetChildMnuDetl(Session.Item("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrScr) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session.Item("evUsrId"), mId, Session.Item("evJobRole"))
            ds.DataSetName = "menubars"

            If (ds.Tables.Count > 0) Then
                ds.Tables(0).TableName = "menus"
                ' A first column named "Exit" means no menu, so Xml2 is hidden and nothing is
                ' built.
                If (ds.Tables(0).Columns(0).ColumnName = "Exit") Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If (ds.Tables.Count > 1) Then
                If (ds.Tables(1).Rows.Count = 0) Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ds.Tables(1).TableName = "items"
                ' Tables 0 and 1 are linked on their first columns as a nested relation, so GetXml
                ' puts items inside their menu element.
                dRelation = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(dRelation)
                dRelation.Nested = True
            End If
            tblCount = ds.Tables.Count - 1
            ' Each table from 1 up is renamed itemsN, which replaces the earlier name "items".
            ' Each one is nested under the one before it, linking column 1 of the parent to column
            ' 0 of the child. With three tables this gives menus, then items1 under it, then
            ' items2 under items1.
            For tblIndex = 1 To tblCount
                ds.Tables(tblIndex).TableName = "items" & tblIndex
                If ((tblIndex + 1) <= ds.Tables.Count - 1) Then
                    dRelation = New DataRelation("items" & tblIndex, ds.Tables(tblIndex).Columns(1), ds.Tables(tblIndex + 1).Columns(0), True)
                    ds.Relations.Add(dRelation)
                    dRelation.Nested = True
                End If
            Next
            exceXmlSTr = ds.GetXml

            'This code is used to remove tag count from the all the tables except level 1 table. 
            If (ds.Tables.Count > 1) Then
                tblCount = ds.Tables.Count - 1
                For tblIndex = 1 To tblCount
                    ' The numbered element tags are turned back into plain items tags at every
                    ' level. The closing ">" in the search text stops "<items1>" from matching
                    ' "<items11>".
                    exceXmlSTr = Replace(exceXmlSTr, "<items" & tblIndex & ">", "<items>")
                    exceXmlSTr = Replace(exceXmlSTr, "</items" & tblIndex & ">", "</items>")
                Next
            End If
            ' The XML is loaded only when the dataset has at least one table.
            If (ds.Tables.Count > 0) Then
                xmlDoc.LoadXml(exceXmlSTr)
                Xml2.Document = xmlDoc
                Xml2.Visible = True
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Opens the report in a named popup window from a startup script.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)

        Try

            ' Backslashes are doubled so the path survives inside the JavaScript string literal.
            ' For example, "a\b" becomes "a\\b".
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim javaSTr As String
            javaSTr = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400," + "menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes" + "')</script>"
            RegisterStartupScript("OpenReport", javaSTr)

        Catch
            Throw
        End Try
    End Sub
#Region " Defined functions for caption"
    ''' <summary>
    ''' Each label gets the result of FnAsgnCaptn, which is passed a literal fallback caption, the
    ''' control key and the CAPTION resource read under MId &amp; "_" &amp; key for the current
    ''' language. Adding a field means adding one line with the same key in both places.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim MId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, enumQueryValues.AttrIntMId)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Business Operation", "PGCaption", objTdll.FNReadResource(MId & "_" & "PGCaption", strlang, "CAPTION"))
            LLBLOppPrdId.Text = FnAsgnCaptn(xmlDoc, "Product ID", "OppPrdId", objTdll.FNReadResource(MId & "_" & "OppPrdId", strlang, "CAPTION"))
            LTTDInstrDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Instrument Date", "InstrDt", objTdll.FNReadResource(MId & "_" & "InstrDt", strlang, "CAPTION"))
            LTTNCommAmount.Text = FnAsgnCaptn(xmlDoc, "Exchange Amount", "CommAmount", objTdll.FNReadResource(MId & "_" & "CommAmount", strlang, "CAPTION"))
            LTTNServiceTax.Text = FnAsgnCaptn(xmlDoc, "Service Tax", "ServiceTax", objTdll.FNReadResource(MId & "_" & "ServiceTax", strlang, "CAPTION"))
            LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(MId & "_" & "Narration", strlang, "CAPTION"))
            LTXTChequeDt.Text = FnAsgnCaptn(xmlDoc, "ChequeDt", "ChequeDt", objTdll.FNReadResource(MId & "_" & "ChequeDt", strlang, "CAPTION"))
            LTTNInsGrpID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "InsGrpID", objTdll.FNReadResource(MId & "_" & "InsGrpID", strlang, "CAPTION"))
            LTXTOppBrId.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "OppBrId", objTdll.FNReadResource(MId & "_" & "OppBrId", strlang, "CAPTION"))
            LTXTOppAcctId.Text = FnAsgnCaptn(xmlDoc, "Account ID", "OppAcctId", objTdll.FNReadResource(MId & "_" & "OppAcctId", strlang, "CAPTION"))
            LTXTOppOprID.Text = FnAsgnCaptn(xmlDoc, "BO ID", "OppOprID", objTdll.FNReadResource(MId & "_" & "OppOprID", strlang, "CAPTION"))
            LTXTInstrNo.Text = FnAsgnCaptn(xmlDoc, "Instrument No", "InstrNo", objTdll.FNReadResource(MId & "_" & "InstrNo", strlang, "CAPTION"))
            LTXTDrawnBr.Text = FnAsgnCaptn(xmlDoc, "Payable Branch", "DrawnBr", objTdll.FNReadResource(MId & "_" & "DrawnBr", strlang, "CAPTION"))
            LTXTFavouring.Text = FnAsgnCaptn(xmlDoc, "Favouring", "Favouring", objTdll.FNReadResource(MId & "_" & "Favouring", strlang, "CAPTION"))
            LTTNDDAmount.Text = FnAsgnCaptn(xmlDoc, "Txn Amount", "DDAmount", objTdll.FNReadResource(MId & "_" & "DDAmount", strlang, "CAPTION"))
            LTTDBusnDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "BusnDt", "BusnDt", objTdll.FNReadResource(MId & "_" & "BusnDt", strlang, "CAPTION"))
            LCBOHeadType.Text = FnAsgnCaptn(xmlDoc, "HeadType", "HeadType", objTdll.FNReadResource(MId & "_" & "HeadType", strlang, "CAPTION"))
            LTXTChequeNo.Text = FnAsgnCaptn(xmlDoc, "ChequeNo", "ChequeNo", objTdll.FNReadResource(MId & "_" & "ChequeNo", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
#End Region

End Class
End Namespace
