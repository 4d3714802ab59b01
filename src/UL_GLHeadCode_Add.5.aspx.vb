' Drives the toolbar actions of a page for entering GL head codes: cancel, clear, add, edit, view
' and opening another page, plus the child menu, report pop-up and caption text. The action
' handlers share state through the ViewState flags ClrKeyFlds and ClrNonKeyFlds. The cancel, add,
' edit and view paths set these flags, and ProcClearAction later reads them to decide which fields
' to wipe. Add and edit first call FnRetValues and continue only when it returns "-1", then reload
' the fields with FnRetriveFromDs and prepend the toolbar code to HdnDynTlBrChange. Browser-side
' work such as focus, toolbar rebuilds, task scripts and the report window is sent as startup
' scripts, and their keys decide which of several competing registrations survives.
Imports System.Data
Imports System.Data.SqlClient
Imports TABS.OM_FAS
Imports System.Web.UI.HtmlControls
Namespace WELNONO
Partial Public Class UL_GLHeadCode_Add
    Inherits System.Web.UI.Page

#Region "Variables"
#End Region

#Region "Controls"
#End Region

#Region "Slect Case Functions"
    ''' <summary>
    ''' Returns the page to its empty state. The parent frame is cleared only when this is not a
    ''' child page, the four status bar texts and their column values are blanked, and both clear
    ''' flags are set True so that a later ProcClearAction wipes key and non-key fields alike.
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
            ' Drops the parent toolbar action kept for this screen; the session key is the second
            ' value packed in HdnPageQryStrVal followed by PrntTlBarAXN.
            Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN") = Nothing
            ViewState("OMTaskGroup") = Nothing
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
    ''' Clears fields according to the flags left by the last action. After ProcAddAction (key
    ''' False, non-key True) only the non-key controls are cleared and focus goes to the first
    ''' ordinary control, while after ProcCancelAction both groups are cleared. The dataset is
    ''' cleared in every case.
    ''' </summary>
    Private Sub ProcClearAction()
        Try
            If ViewState("ClrKeyFlds") = True Then
                FnClearKeyCtls()
                If IsChildPage = False Then
                    FnClearParentFrmKeyCtls()
                End If
                ' Focus is moved only if nothing is registered under the "focus" key yet, so a
                ' focus request made earlier in the same response, such as from SetFocus, is kept.
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstKCtl()
                End If
            End If
            If ViewState("ClrNonKeyFlds") = True Then
                FnClearCtls()
                If IsChildPage = False Then
                    FnClearParentFrmCtls()
                End If
                If IsStartupScriptRegistered("focus") = False Then
                    FnFocusToFirstCtl()
                End If
            End If
            FnClearDataset()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a record for editing only when FnRetValues returns "-1"; any other result shows the
    ''' message page for the current toolbar code and leaves the form untouched.
    ''' </summary>
    Private Sub ProcEditAction()
        Try
            Dim ErrNo As Object = FnRetValues()
            If Not ErrNo = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            FnRetriveFromDs()
            ' A record whose modified status is "Y" gets the extra "#D|Y:" marker. For toolbar
            ' code "E" and a previous value "A#", the field becomes "E#D|Y:A#"; otherwise it would
            ' be "E#A#".
            If FnRtnColValue("evRecModifiedStatus") = "Y" Then
                HdnDynTlBrChange.Value = ToolTxt.Value & "#D|Y:" & HdnDynTlBrChange.Value
            Else
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" & HdnDynTlBrChange.Value
            End If
            ' With both flags False, a later clear keeps the loaded record's key and non-key
            ' values.
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
            ' When HDNDisableAll is "Y" the record is shown, but its fields and sub-control
            ' buttons are disabled, as in view mode.
            If HDNDisableAll.Value = "Y" Then
                FnEnableCtls(False)
                FnEnableSubCtls(False)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a new entry after the same "-1" check as edit. The non-key controls are cleared
    ''' before FnRetriveFromDs refills them, and the flags keep the key fields but let a later clear
    ''' wipe the non-key ones.
    ''' </summary>
    Private Sub ProcAddAction()
        Try
            Dim ErrNo As Object = FnRetValues()
            If Not ErrNo = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                Exit Sub
            End If
            If IsChildPage = False Then
                FnClearParentFrmCtls()
            End If
            FnClearCtls()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = True
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Opens the page named by StrOpenPageName, passing the four values packed in HdnPageQryStrVal:
    ''' values 1 to 4 become MID, SCR, MPT and ACR, followed by the screen type.
    ''' </summary>
    Private Sub ProcMainPgOpenAction()
        Try
            Dim strMenuID As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            Dim strScrId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            Dim strMpgtyp As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            Dim strACR As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)
            ' On failure DoLdCMenu is set to "N" and no redirect happens; on success the entered
            ' values and dataset fields are stored before the redirect.
            Dim varRetVal As Object = FnRetValues()
            If Not varRetVal = "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ViewState("DoLdCMenu") = "N"
                Exit Sub
            End If
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
            ViewState("DoLdCMenu") = "Y"
            ' Child pages add CHILD=YES to the query string. Redirect is called with endResponse
            ' False, so the current request is not aborted and the rest of the page lifecycle
            ' still runs.
            If IsChildPage = True Then
                Response.Redirect(StrOpenPageName + "?ACR=" + strACR + "&MID=" + strMenuID & "&SCR=" & strScrId & "&MPT=" & strMpgtyp & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
            Else
                Response.Redirect(StrOpenPageName + "?ACR=" + strACR + "&MID=" + strMenuID & "&SCR=" & strScrId & "&MPT=" & strMpgtyp & "&SCRTYP=" & StrScrType, False)
            End If


        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Shows the current record read-only. The toolbar code is forced to "V", the toolbar is
    ''' rebuilt and the fields are reloaded; then fields and sub-controls are disabled while the
    ''' buttons stay enabled, and focus is requested on txtGetIt.
    ''' </summary>
    Private Sub ProcViewPgOpenAction()
        Try
            ToolTxt.Value = "V"
            FnChangeToPreTBAction()
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" & HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, False)
            FnEnableCtls(False) 'This line disables all the fields and the Help Icons and the Go Icon.
            FnEnableSubCtls(False) 'This line disables all the buttons and the Drop down available on an user control
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the client toolbar with the screen type from ViewState. When none is stored it uses
    ''' "Y" if the page has a child page and "N" otherwise, and the value is also saved in
    ''' HdnScrType for the next post.
    ''' </summary>
    Private Sub FnChangeToPreTBAction()
        Dim strScript As String
        Try
            Dim TBtype As String
            ' VB treats an empty string as equal to Nothing here, so an empty stored ScrType also
            ' falls back to the child-page rule.
            If Not ViewState("ScrType") = Nothing Then
                TBtype = CType(ViewState("ScrType"), String)
            Else
                If blnHasChildPage Then
                    TBtype = "Y"
                Else
                    TBtype = "N"
                End If
            End If
            HdnScrType.Value = Trim(TBtype)
            strScript = "<SCRIPT language='javascript'>objTB.Build('" & Trim(TBtype) & "');objTB.fnChangeTBBtn('" & Trim(TBtype) & "');</SCRIPT>"
            RegisterStartupScript("ChangeToPreTBAction", strScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The generated script focuses the element only if it is not disabled. Because ASP.NET ignores
    ''' a repeat registration with the same key, only the first focus request in a response takes
    ''' effect.
    ''' </summary>
    Private Sub SetFocus(ByVal ctrl As String)
        Try
            Dim strScript As String
            strScript = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
            '***************************************************************************************************************
            'Note while using the above code system identifies visible and invisible controls, if visible - focus) else do not throw any error. 
            RegisterStartupScript("focus", strScript)
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' strTaskGroup is wrapped in a script tag as-is, so it must already be valid JavaScript. The
    ''' two keys let a task-manager script and a process-button script both register in one
    ''' response, while a second call with the same flag value is ignored.
    ''' </summary>
    Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
        Try
            '*** This Function will called after task group sets and 
            '*** Build the necessary javascript function and set the javascript
            '*** it will called based upon parameter value
            Dim StrScript As String = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
            If IsFromPB = False Then
                '*** Inside Task Manager. Upon expired task. 
                RegisterStartupScript("OMTask", StrScript)
            Else
                '*** From Process Button. 
                RegisterStartupScript("DefaultOMTask", StrScript)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Blanks the seven control-setting columns in every row of TBLOMTASK while keeping the rows
    ''' themselves; a dataset without that table raises an exception, which is rethrown.
    ''' </summary>
    Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
        Dim dr As DataRow, ictr1 As Integer
        Try
            For ictr1 = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
                dr = dsFlds.Tables("TBLOMTASK").Rows(ictr1)
                With dr
                    .Item("CTLID") = ""
                    .Item("ENABLE") = ""
                    .Item("VISIBLE") = ""
                    .Item("READONLY") = ""
                    .Item("ROWHIDE") = ""
                    .Item("CLEARCTL") = ""
                    .Item("FOCUSTOCTRL") = ""
                End With
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies caption values from DView into the PageCtlCaption element beside the matching
    ''' PageCtlName in xmlDoc; rows with no matching node or no caption element are skipped.
    ''' </summary>
    Private Sub ProcAsgnCaptn(ByRef xmlDoc As System.Xml.XmlDocument, ByVal DView As DataView)
        Dim strErr As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
        Try
            Dim XmlNavigator As System.Xml.XmlNode
            Dim XmlNodeList As System.Xml.XmlNodeList
            Dim inctr As Integer
            Dim snodename As String

            For inctr = 0 To DView.Count - 1
                ' Mid strips a prefix the length of the first HdnPageQryStrVal value plus one more
                ' character. With "M1" and a Name of "M1_HeadName", Mid starts at position 4 and
                ' yields "HeadName".
                snodename = "DETAIL/Table[PageCtlName='" & Mid(DView(inctr)("Name"), strErr.Length + 2) & "']/PageCtlName"
                XmlNavigator = xmlDoc.SelectSingleNode(snodename)
                If Not IsNothing(XmlNavigator) Then
                    XmlNodeList = XmlNavigator.ParentNode.SelectNodes("PageCtlCaption")
                    If XmlNodeList.Count > 0 Then
                        XmlNodeList.Item(0).InnerText = DView(inctr)("Value")
                    End If
                End If
            Next
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Builds the child menu XML for the Xml2 control from the dataset returned by
    ''' FnGetChildMnuDetl. Xml2 is hidden when the first table's first column is named "Exit" or
    ''' when the second table has no rows.
    ''' </summary>
    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim menuDs As New DataSet
            Dim itemRelation As System.Data.DataRelation
            Dim Ctr As Integer
            Dim StrScreenId As String
            Dim StrString As String
            Dim ServerXMLDoc As New Xml.XmlDocument
            ' The MID query string value takes priority; the first HdnPageQryStrVal value is used
            ' only when MID is absent or empty.
            If Not Request.QueryString("MID") = "" Then
                StrScreenId = Request.QueryString("MID")
            Else
                StrScreenId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, the second HdnPageQryStrVal value, today's
            ' date in Global_asax.DateFormat, two spaces and the current time of day.
            menuDs = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now().Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrScreenId, Session("evJobRole"))
            menuDs.DataSetName = "menubars"
            If menuDs.Tables.Count > 0 Then
                menuDs.Tables(0).TableName = "menus"
                If menuDs.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If menuDs.Tables.Count > 1 Then
                If menuDs.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                menuDs.Tables(1).TableName = "items"
                ' This nested relation links column 0 of "menus" to column 0 of the next table, so
                ' GetXml writes item rows inside their menu element.
                itemRelation = New System.Data.DataRelation("items", menuDs.Tables(0).Columns(0), menuDs.Tables(1).Columns(0), True)
                menuDs.Relations.Add(itemRelation)
                itemRelation.Nested = True
            End If
            ' Each deeper table is renamed items1, items2 and so on, which also renames table 1
            ' from "items". Each table is linked from its column 1 to column 0 of the next and
            ' nested, giving the chain menus, items1, items2.
            For Ctr = 1 To menuDs.Tables.Count - 1
                menuDs.Tables(Ctr).TableName = "items" & Ctr
                If Ctr + 1 <= menuDs.Tables.Count - 1 Then
                    itemRelation = New System.Data.DataRelation("items" & Ctr, menuDs.Tables(Ctr).Columns(1), menuDs.Tables(Ctr + 1).Columns(0), True)
                    menuDs.Relations.Add(itemRelation)
                    itemRelation.Nested = True
                End If
            Next
            StrString = menuDs.GetXml()

            ' The numbered element names are turned back into plain items tags, so with three
            ' tables both <items1> and <items2> become <items> at every nesting level.
            If menuDs.Tables.Count > 1 Then
                For Ctr = 1 To menuDs.Tables.Count - 1
                    StrString = Replace(StrString, "<items" & Ctr & ">", "<items>")
                    StrString = Replace(StrString, "</items" & Ctr & ">", "</items>")
                Next
            End If
            ' When no tables come back, Xml2 is left as it was.
            If menuDs.Tables.Count > 0 Then
                ServerXMLDoc.LoadXml(StrString)
                Xml2.Document = ServerXMLDoc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are doubled because the path goes inside a single-quoted JavaScript string,
    ''' where a lone backslash starts an escape; C:\r\a.pdf becomes C:\\r\\a.pdf. The window opens
    ''' when the page loads in the browser.
    ''' </summary>
    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try
            StrReportPath = StrReportPath.Replace("\", "\\")
            Dim StrScript As String = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"

            RegisterStartupScript("OpenReport", StrScript)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Sets each label's text through FnAsgnCaptn. Each call passes an English default, the control
    ''' key, and the resource text read in the current language under the first HdnPageQryStrVal
    ''' value, an underscore and that key.
    ''' </summary>
    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As System.Xml.XmlDocument)
        Try
            Dim strMenuId As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Head Code Creation", "PGCaption", objTdll.FNReadResource(strMenuId & "_PGCaption", strlang, "CAPTION"))
            LTXTGLHeadId.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GLHeadId", objTdll.FNReadResource(strMenuId & "_GLHeadId", strlang, "CAPTION"))
            LTXTHeadName.Text = FnAsgnCaptn(xmlDoc, "Head Name", "HeadName", objTdll.FNReadResource(strMenuId & "_HeadName", strlang, "CAPTION"))
            LCBOHeadType.Text = FnAsgnCaptn(xmlDoc, "Head Type", "HeadType", objTdll.FNReadResource(strMenuId & "_HeadType", strlang, "CAPTION"))
            LCBOHeadCatg.Text = FnAsgnCaptn(xmlDoc, "Head Category", "HeadCatg", objTdll.FNReadResource(strMenuId & "_HeadCatg", strlang, "CAPTION"))
            LTXTTopLvlHeadId.Text = FnAsgnCaptn(xmlDoc, "Top Level Head ID", "TopLvlHeadId", objTdll.FNReadResource(strMenuId & "_TopLvlHeadId", strlang, "CAPTION"))
            LCHKPostedHead.Text = FnAsgnCaptn(xmlDoc, "Posted Head", "PostedHead", objTdll.FNReadResource(strMenuId & "_PostedHead", strlang, "CAPTION"))
            LCHKDirectPosting.Text = FnAsgnCaptn(xmlDoc, "Direct Posting", "DirectPosting", objTdll.FNReadResource(strMenuId & "_DirectPosting", strlang, "CAPTION"))
            LCHKMultiCyId.Text = FnAsgnCaptn(xmlDoc, "Multi Currency(Y/N)", "MultiCyId", objTdll.FNReadResource(strMenuId & "_MultiCyId", strlang, "CAPTION"))
            LCBOCyId.Text = FnAsgnCaptn(xmlDoc, "Currency Id", "CyId", objTdll.FNReadResource(strMenuId & "_CyId", strlang, "CAPTION"))
            LCHKHasLwLvl.Text = FnAsgnCaptn(xmlDoc, "HasLwLvl", "HasLwLvl", objTdll.FNReadResource(strMenuId & "_HasLwLvl", strlang, "CAPTION"))
            LTXTCatgId.Text = FnAsgnCaptn(xmlDoc, "CatgId", "CatgId", objTdll.FNReadResource(strMenuId & "_CatgId", strlang, "CAPTION"))
            LTXTCatgName.Text = FnAsgnCaptn(xmlDoc, "CatgName", "CatgName", objTdll.FNReadResource(strMenuId & "_CatgName", strlang, "CAPTION"))
            LTXTBALCATGID.Text = FnAsgnCaptn(xmlDoc, "BalSheet Category ID", "BALCATGID", objTdll.FNReadResource(strMenuId & "_BALCATGID", strlang, "CAPTION"))
            LTXTBALCatgName.Text = FnAsgnCaptn(xmlDoc, "BalSheet Category Name", "BALCatgName", objTdll.FNReadResource(strMenuId & "_BALCatgName", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub


#End Region
End Class
End Namespace
