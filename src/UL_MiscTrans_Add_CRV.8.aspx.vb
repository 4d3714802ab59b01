Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Xml
Imports System.Configuration
Imports TTUtility.TTUtils
Imports TTDateCalculator.TTDate
Imports TTDateCalculator.TTNumeric
Imports TTDateCalculator.TTControlText
Imports TTSelector.ResultColumns
Imports TTSelector.DBAssist
Imports WELNONOFRW.FRW
Imports FAS_Enums
Imports FAS_Utility


Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
	Inherits System.Web.UI.Page
	Dim strlang As String
	Dim dsFlds As DataSet
	Dim StrScrType As String
	Dim IsChildPage As Boolean

	Private Sub ProcDraftAction()
		Try
			' A result of "-1" means success. Any other result shows the message page for the
			' current toolbar action and leaves the flags and fields unchanged.
			Select Case FnSaveValues()
				Case "-1"
					FnRetriveFromDs()
					' The toolbar change string is built as the current action code, then #, then
					' the previous value, so the latest action always comes first.
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					' Both flags are True, so the next clear empties key and non-key fields after
					' a successful save.
					ViewState("ClrKeyFlds") = True
					ViewState("ClrNonKeyFlds") = True
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("F", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub

	Private Sub ProcGetHistoryAction()
		Try
			Dim _Add As Boolean

			Select Case FnGetHistoryValues()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = False
					ViewState("ClrNonKeyFlds") = False
					_Add = True
					FnShowNonKeyFlds(False, _Add)
					FnEnableBtnCtls(True)
					SetFocus("txtGetIt")
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub

	Private Sub ProcGetDraftAction()
		Try
			Dim _Add As Boolean

			Select Case FnGetDraftValues()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = False
					ViewState("ClrNonKeyFlds") = False
					_Add = True
					FnShowNonKeyFlds(True, _Add)
					FnEnableBtnCtls(True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select
		Catch
			Throw
		End Try
	End Sub

	Private Sub ProcGetUnauthorised()
		Try
			Dim _Add As Boolean

			Select Case FnGetUnauthorised()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = False
					ViewState("ClrNonKeyFlds") = False
					_Add = False
					FnShowNonKeyFlds(False, _Add)
					' Key and sub-key controls are disabled, so the key of a retrieved
					' unauthorised record cannot be changed.
					FnEnableKeyCtls(False)
					FnEnableSubKeyCtls(False)
					FnEnableBtnCtls(True)
					SetFocus("txtGetIt")
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub
	Private Sub ProcApprovalAction()
		Try
			Select Case FnSaveValues()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = True
					ViewState("ClrNonKeyFlds") = True
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("AP", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub
	Private Sub ProcRejectAction()
		Try
			Select Case FnSaveValues()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = True
					ViewState("ClrNonKeyFlds") = True
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("R", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub
	Private Sub ProcConfirmAction()
		Try
			Select Case FnSaveValues()
				Case "-1"
					FnRetriveFromDs()
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = True
					ViewState("ClrNonKeyFlds") = True
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("CN", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select
		Catch
			Throw
		End Try

	End Sub

	Private Sub ProcExecuteAction()
		Try
			Select Case FnExecuteValues()
				Case "-1"
					' Unlike the save actions, success here does not reload the fields, extend the
					' toolbar string or set the clear flags.
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("E", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub

	Private Sub ProcPrintAction()
		Try
			Dim _rDr As DataRow
			Select Case FnPrintValues()
				Case "-1"
					' This needs at least one row in TBLCONTROLDEF, and that row's URL column is
					' the report address.
					_rDr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
					ProcGenerateRpt(CStr(_rDr("URL")))
					_rDr = Nothing
					FnFocusToFirstCtl()
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select
		Catch
			Throw
		End Try

	End Sub

	Private Sub ProcDeleteAction()
		Try

			Select Case FnDeleteValues()
				Case "-1"
					FnRetriveFromDs()
					' The clear flags are not set here, so they keep whatever value the earlier
					' action left.
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					HdnErrMsgTxt.Value = "-1"
					FnShowMsgPage("D", True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub

	Private Sub ProcCancelAction()
		Try
			' Parent frame controls are cleared only when this page is not opened as a child.
			If IsChildPage = False Then
				FnClearParentFrmCtls()
				FnClearParentFrmKeyCtls()
			End If
			sbRecStatus.InnerText = ""
			sbRecModifiedStatus.InnerText = ""
			sbModifiedBy.InnerText = ""
			sbModifiedDate.InnerText = ""
			' The status bar cells and their stored column values are both cleared so they stay in
			' step.
			FnChangeColValues("evRecStatus", "", False)
			FnChangeColValues("evRecModifiedStatus", "", False)
			FnChangeColValues("evModifiedBy", "", False)
			FnChangeColValues("evModifiedDate", "", False)

			Xml2.Visible = False
			ViewState("ClrKeyFlds") = True
			ViewState("ClrNonKeyFlds") = True
			ViewState("FocusToCtrl") = Nothing

			'to remove the prnt tlbr info from session
			Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN") = Nothing
			ViewState("OMTaskGroup") = Nothing '' reset ViewState OMTaskGroup, so that when clear button is clicked.

			''clear task information.
			FnChangeColValues("evTaskName", "", False)
			FnClearCtls()
			FnClearDataset()
			FnClearKeyCtls()

			'''- This procedure is called to show the Metadata label
			FnShowNonKeyFlds(False, True)
		Catch
			Throw
		End Try
	End Sub

	''Procedure to clear the contents of the page
	Private Sub ProcClearAction()
		Try
			' These flags are set by each action handler, so they decide whether this clear
			' empties key controls, non-key controls, or both.
			If ViewState("ClrKeyFlds") = True Then
				FnClearKeyCtls()
				If IsChildPage = False Then
					FnClearParentFrmKeyCtls()
				End If
				' SetFocus registers under the key focus, so a focus already set during this
				' request is kept, and the first key or non-key control gets focus only when none
				' was set.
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

			FnClearDataset()

		Catch
			Throw
		End Try
	End Sub

	''Procedure to change the status to Edit when Edit button is clicked
	Private Sub ProcEditAction()
		Try

			Select Case FnRetValues()
				Case "-1"
					'fill the non-key fields with data of the key fields 
					FnRetriveFromDs()
					If FnRtnColValue("evRecModifiedStatus") = "Y" Then
						' When the record's modified status is Y, the extra segment is placed
						' after the action code and before the previous toolbar value.
						HdnDynTlBrChange.Value = [ToolTxt].Value + "#D|Y:P|Y:" + HdnDynTlBrChange.Value
					Else
						HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					End If
					ViewState("ClrKeyFlds") = False
					ViewState("ClrNonKeyFlds") = False

					''Show Non key fields and enable it
					FnShowNonKeyFlds(True, True)
					FnEnableBtnCtls(True)

					' When HDNDisableAll is Y, the fields that were just shown as editable are
					' locked again, so the record stays read-only.
					If HDNDisableAll.Value = "Y" Then
						FnEnableCtls(False)
						FnEnableSubCtls(False)
					End If
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub

	''Procedure to change the status to Add when Add button is clicked
	Private Sub ProcAddAction()
		Try

			Select Case FnRetValues()
				Case "-1"
					' The non-key fields are cleared before the retrieve, and ClrKeyFlds stays
					' False so the key the user entered survives the next clear.
					If Not IsChildPage Then FnClearParentFrmCtls()
					FnClearCtls()
					'fill the non-key fields with data of the key fields
					FnRetriveFromDs()
					'Multilingual code
					HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
					ViewState("ClrKeyFlds") = False
					ViewState("ClrNonKeyFlds") = True
					FnShowNonKeyFlds(True, True)
					FnEnableBtnCtls(True)
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
			End Select

		Catch
			Throw
		End Try
	End Sub


	''Procedure executed when page is opened from Work Area
	Private Sub ProcMainPgOpenAction()
		Try
			Dim StrPMID, StrPSCR, StrPMPT, StrPACR As String
			''StrPMID - Parent Menu ID. main page, StrPSCR - parent screen name, StrPMPT - parent menu prompt, StrPACR - Parent Action name. Where child menu is involved, these hidden variables keep track of main menu id etc.  
			StrPMID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
			StrPSCR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
			StrPMPT = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
			StrPACR = FnRetPageHdnVal(HdnPageQryStrVal.Value, 4)

			Select Case FnRetValues()
				Case "-1"
					AsgnEntColintoStorage()
					'''-Assigning Entire Column into Storage to pass in the User Security 
					''Make the menu load on ajax postback be enabled
					AsgnDsfldsintoSession()
					' DoLdCMenu is Y only after a successful retrieve and N after a failed one.
					ViewState("DoLdCMenu") = "Y"

					If IsChildPage Then
						' Passing False to Redirect lets the current request finish instead of
						' ending it at once. The child form only adds CHILD=YES to the query
						' string.
						Response.Redirect(StrOpenPageName & "?ACR=" & StrPACR & "&MID=" & StrPMID & "&SCR=" & StrPSCR & "&MPT=" & StrPMPT & "&SCRTYP=" & StrScrType & "&CHILD=YES", False)
					Else
						Response.Redirect(StrOpenPageName & "?ACR=" & StrPACR & "&MID=" & StrPMID & "&SCR=" & StrPSCR & "&MPT=" & StrPMPT & "&SCRTYP=" & StrScrType, False)
					End If
				Case Else
					FnShowMsgPage([ToolTxt].Value.Trim(), False)
					ViewState("DoLdCMenu") = "N"
			End Select
		Catch
			Throw
		End Try

	End Sub

	''Procedure executed when page is opened from Query screen or is opened to view the record
	Private Sub ProcViewPgOpenAction()
		Try
			' The action is forced to V before the toolbar is rebuilt, so the toolbar string
			' starts with V.
			[ToolTxt].Value = "V"
			FnChangeToPreTBAction()
			FnRetriveFromDs()
			HdnDynTlBrChange.Value = [ToolTxt].Value + "#" + HdnDynTlBrChange.Value
			ViewState("ClrKeyFlds") = False
			ViewState("ClrNonKeyFlds") = False
			''Display the captions and data for Add instance.
			'''Add mode is false as retrieved controls should be in disabled mode
			FnShowNonKeyFlds(True, False)

			''Disable both key and non-key fields
			FnEnableCtls(False)
			FnEnableSubCtls(False)
			FnEnableBtnCtls(True)

			''Set focus to text box control in the KeyCtls Pane
			SetFocus("txtGetIt")
		Catch
			Throw
		End Try
	End Sub

	Private Sub FnChangeToPreTBAction()
		Dim strST, strBuildST As String
		Try
			' ViewState gives back an Object, and comparing it with Nothing also treats an empty
			' string as Nothing. In that case the toolbar type comes from blnHasChildPage.
			If ViewState("ScrType") <> Nothing Then
				strBuildST = ViewState("ScrType")
			Else
				If blnHasChildPage Then
					strBuildST = "Y"
				Else
					strBuildST = "N"
				End If
			End If
			HdnScrType.Value = Trim(strBuildST)
			' The same Y or N value builds the client toolbar and picks its buttons, and it is
			' also kept in HdnScrType for the next postback.
			strST = "<SCRIPT language='javascript'>objTB.Build('" & Trim(strBuildST) & "');objTB.fnChangeTBBtn('" & Trim(strBuildST) & "');</SCRIPT>"
			Me.RegisterStartupScript("ChangeToPreTBAction", strST)

		Catch
			Throw
		End Try

	End Sub

	Private Sub SetFocus(ByVal ctrl As String)
		Try
			Dim strFocus As String

			'''- Javascript to set focus on the control passed
			'''- IF - condition to check whether the control is disabled. To avoid the error of setting focus on the disabled control.
			strFocus = "<SCRIPT language='javascript'>if (document.getElementById('" & ctrl & "').disabled == false){document.getElementById('" & ctrl & "').focus()};</SCRIPT>"
			Me.RegisterStartupScript("focus", strFocus)
		Catch
			Throw
		End Try

	End Sub

	Private Sub ProcRegStartOMTask(ByVal strTaskGroup As String, Optional ByVal IsFromPB As Boolean = False)
		Try
			Dim strfn As String
			strfn = "<SCRIPT language='javascript'>" & strTaskGroup & "</SCRIPT>"
			' The two keys let a task script from the postback and the default task script both be
			' registered in one response.
			If IsFromPB = False Then
				RegisterStartupScript("OMTask", strfn)
			Else
				RegisterStartupScript("DefaultOMTask", strfn)
			End If
		Catch
			Throw
		End Try
	End Sub
	Private Sub ProcClearOMTaskDS(ByRef dsFlds As DataSet)
		Try
			Dim i As Integer
			' Rows are kept and only their control attribute columns are blanked. The parameter
			' hides the page field of the same name.
			For i = 0 To dsFlds.Tables("TBLOMTASK").Rows.Count - 1
				With dsFlds.Tables("TBLOMTASK").Rows(i)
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

	Private Sub ProcAsgnCaptn(ByRef xmlDoc As XmlDocument, ByVal DView As DataView)
		Dim StrPath As String
		Dim NdList As XmlNodeList
		Dim Nd As XmlNode
		Dim StrPrefix As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
		Try
			For i As Integer = 0 To DView.Count - 1
				StrPath = "DETAIL/Table[PageCtlName='" & Mid(DView.Item(i)("Name"), StrPrefix.Length + 2) & "']/PageCtlName" '##Ctrls
				''Path of the PageCtlName tag inside Table tag
				Nd = xmlDoc.SelectSingleNode(StrPath)
				If Not IsNothing(Nd) Then
					'' Get the Pagectlcapation's parent, which is the Table node and now get all the PageCtlCaption nodes below table ( i.e only 1 if the table is a single row table or
					'' n if the table is a n record table. In the second case create an XmlNodeList ) )
					NdList = Nd.ParentNode.SelectNodes("PageCtlCaption")
					' Only the first PageCtlCaption under the matching Table node is set, even
					' when that table holds several rows.
					If NdList.Count > 0 Then NdList.Item(0).InnerText = DView.Item(i)("Value")
				End If
			Next
		Catch
			Throw
		End Try
	End Sub

	'''- Starting of Child menu from Main Page - Unused in this version Child Menus called from toolbar.,
	'''- developer has to call it manually
	Private Sub ProcChildMenu(ByVal StrToolTxt As String)
		Try
			Dim Ds As DataSet = New DataSet
			Dim rel As DataRelation
			Dim CntDS As Integer
			Dim str As String
			Dim xmlTempDoc As New XmlDocument
			Dim StrParentMenuID As String
			'Call OM Function.

			If Request.QueryString("MID") <> "" Then
				StrParentMenuID = Request.QueryString("MID")
			Else
				StrParentMenuID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
			End If
			' The first argument joins the user id, the screen name from slot 2, today's date, two
			' spaces and the time of day.
			Ds = ObjOmMgr.FnGetChildMnuDetl(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, StrToolTxt, Session("evUsrId"), StrParentMenuID, Session("evJobRole"))

			Ds.DataSetName = "menubars"
			If Ds.Tables.Count > 0 Then
				Ds.Tables(0).TableName = "menus"
				' A first column named Exit means there is no child menu, so the menu XML is
				' hidden and nothing more is built.
				If Ds.Tables(0).Columns(0).ColumnName = "Exit" Then  ''check whether the child menu exists
					Xml2.Visible = False
					Exit Sub
				End If
			End If

			''check whether the child menu exists
			''first time when page loads menus.xsl file is used ,not items.xsl
			''when user request for loading more items using menus.item.xsl is used from the second time.
			If Ds.Tables.Count > 1 Then
				If Ds.Tables(1).Rows.Count = 0 Then
					Xml2.Visible = False
					Exit Sub

				End If

				Ds.Tables(1).TableName = "items"
				' This relation is made while table 1 is still named items; the loop below then
				' renames that table to items1. Nested is set so that GetXml writes the items rows
				' inside their menus rows.
				rel = New DataRelation("items", Ds.Tables(0).Columns(0), Ds.Tables(1).Columns(0), True)
				Ds.Relations.Add(rel)

				rel.Nested = True
			End If

			' The loop variable is the same CntDS declared above, since Visual Basic names ignore
			' case. Each table from index 1 is renamed items1, items2 and so on, because a DataSet
			' needs distinct table names, and each is nested under the previous one through its
			' second column.
			For CntDs = 1 To Ds.Tables.Count - 1
				Ds.Tables(CntDs).TableName = "items" & CntDs
				If CntDs + 1 <= Ds.Tables.Count - 1 Then
					rel = New DataRelation("items" & CntDs, Ds.Tables(CntDs).Columns(1), Ds.Tables(CntDs + 1).Columns(0), True)
					Ds.Relations.Add(rel)
					rel.Nested = True
				End If
			Next

			str = Ds.GetXml

			If Ds.Tables.Count > 1 Then
				' GetXml writes each table under its own name, so the numbered tags are turned
				' back into plain items here. For three tables the XML holds <items1> and
				' <items2>, and both become <items>.
				For CntDs = 1 To Ds.Tables.Count - 1

					'''change the item to items0, items1 which are stored in str back to items n is performed here
					'''replacing the tags in one dataset with the tags in one dataset - items name same for all datasets
					''While passing immediate child node as items it passes according the number of items tables

					str = Replace(str, "<items" & CntDs & ">", "<items>")
					str = Replace(str, "</items" & CntDs & ">", "</items>")
				Next
			End If

			If Ds.Tables.Count > 0 Then
				xmlTempDoc.LoadXml(str)
				Xml2.Document = xmlTempDoc

				''Display
				Xml2.Visible = True
			End If

		Catch
			Throw
		End Try
	End Sub

	'''- Report open - to call another asp page and involve a crystal report
	''' - The report is opened in a named modal window.
	Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
		Try
			Dim strJavaScript As String

			' Backslashes are doubled so that the path stays the same inside the JavaScript string
			' literal. For example, a\b becomes a\\b.
			StrReportPath = StrReportPath.Replace("\", "\\")
			' The window has a fixed name, so printing again loads the report into the same window
			' instead of opening a new one.
			strJavaScript = "<script language='javascript'>window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')</script>"
			RegisterStartupScript("OpenReport", strJavaScript)

		Catch
			Throw
		End Try

	End Sub

	Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
		'''Declaring Variables for Status and Business Date Captions 
		Dim strCaption, strMenuId As String

		' The menu ID comes from slot 1 of HdnPageQryStrVal, the same slot
		' ProcMainPgOpenAction reads as the parent menu ID. Each resource key is that value plus a
		' suffix such as _BrID.
		Try
			''Get Menu ID from query string.
			strMenuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
			'' Label Captions in Page are overridden in according to the XML Caption Dictionary
			''To retrieve the value of Table Caption defined in the XML 
			strCaption = FnAsgnCaptn(xmlDoc, "", "PGCaption", objTdll.FNReadResource(strMenuId + "_PGCaption", strlang, "CAPTION"))
			' An empty caption falls back to the product name looked up for the screen.
			If strCaption = "" Then
				LTXTPGCaption.Text = ObjDAL.FnGetPrdName(strMenuId)
			Else
				LTXTPGCaption.Text = strCaption
			End If

			LLBLBusnDt.Text = FnAsgnCaptn(xmlDoc, "Business Date", "BusnDt", objTdll.FNReadResource(strMenuId + "_BusnDt", strlang, "CAPTION"))
			LTXTFASTxnID.Text = FnAsgnCaptn(xmlDoc, "Transaction ID", "FASTxnID", objTdll.FNReadResource(strMenuId + "_FASTxnID", strlang, "CAPTION"))
			LTXTBrID.Text = FnAsgnCaptn(xmlDoc, "Branch ID", "BrID", objTdll.FNReadResource(strMenuId + "_BrID", strlang, "CAPTION"))
			LTXTPrdID.Text = FnAsgnCaptn(xmlDoc, "Product ID", "PrdID", objTdll.FNReadResource(strMenuId + "_PrdID", strlang, "CAPTION"))
			LTXTAcctID.Text = FnAsgnCaptn(xmlDoc, "Account ID", "AcctID", objTdll.FNReadResource(strMenuId + "_AcctID", strlang, "CAPTION"))
			LTXTGlHeadID.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GlHeadID", objTdll.FNReadResource(strMenuId + "_GlHeadID", strlang, "CAPTION"))
			LCBOTxnType.Text = FnAsgnCaptn(xmlDoc, "Transaction Type", "TxnType", objTdll.FNReadResource(strMenuId + "_TxnType", strlang, "CAPTION"))
			LCBOTxnCyID.Text = FnAsgnCaptn(xmlDoc, "Currency ID", "TxnCyID", objTdll.FNReadResource(strMenuId + "_TxnCyID", strlang, "CAPTION"))
			LMULNarration.Text = FnAsgnCaptn(xmlDoc, "Narration", "Narration", objTdll.FNReadResource(strMenuId + "_Narration", strlang, "CAPTION"))
			LTTNDrAmt.Text = FnAsgnCaptn(xmlDoc, "Debit Txn. Amount", "DrAmt", objTdll.FNReadResource(strMenuId + "_DrAmt", strlang, "CAPTION"))
			LTTNCrAmt.Text = FnAsgnCaptn(xmlDoc, "Credit Txn. Amount", "CrAmt", objTdll.FNReadResource(strMenuId + "_CrAmt", strlang, "CAPTION"))
			LTTDValueDt_TEXT.Text = FnAsgnCaptn(xmlDoc, "Value Date", "ValueDt", objTdll.FNReadResource(strMenuId + "_ValueDt", strlang, "CAPTION"))
			LCHKIsRvrsl.Text = FnAsgnCaptn(xmlDoc, "Reversal", "IsRvrsl", objTdll.FNReadResource(strMenuId + "_IsRvrsl", strlang, "CAPTION"))


		Catch
			Throw
		End Try

	End Sub
End Class
End Namespace
