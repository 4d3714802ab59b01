' Fills in parts of a web page for a GL head code: a child menu, a report popup and the label
' captions. The menu is built by loading a DataSet, reshaping it into nested XML and handing that
' to the Xml2 control. The report is opened by a startup script that the page emits. Captions come
' from FnAsgnCaptn, using resource keys built from the menu id. Both the menu and the captions
' read that id from position 1 of HdnPageQryStrVal through FnRetPageHdnVal. Every method rethrows
' any exception unchanged.
Imports System.Web.UI.WebControls
Imports System.Xml
Imports TTDateSuite.DateFieldJava
Imports TTUserCtrlFieldsWithCal
Imports TTUserCharFieldsWithCal
Imports TTUserNumericFields
Imports System.Web

Namespace WELNONO
Partial Public Class UL_GLHeadCode_View
    Inherits System.Web.UI.Page

    Private Sub ProcChildMenu(ByVal StrToolTxt As String)
        Try
            Dim rel As DataRelation
            Dim ds As New DataSet
            Dim lintRootTblCnt, lintCnt As Integer
            Dim StrMnuId As String
            Dim strXml As String
            Dim doc As New XmlDocument
            ' The MID query string takes priority, and the hidden field is used only when it is
            ' empty.
            If Request.QueryString("MID") <> "" Then
                StrMnuId = Request.QueryString("MID")
            Else
                StrMnuId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            End If
            ' The first argument joins the user id, position 2 of the hidden value, the current
            ' date and the time of day into one string.
            ds = ObjOmMgr.FnGetChildMnuDetl(CStr(Session("evUsrId") + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Format((Now.Date), Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString), _
                                            StrToolTxt, CStr(Session("evUsrId")), StrMnuId, CStr(Session("evJobRole")))
            ds.DataSetName = "menubars"
            If ds.Tables.Count > 0 Then
                ds.Tables(0).TableName = "menus"
                ' A first column named "Exit" means no menu should be shown, so the control is
                ' hidden and no XML is built.
                If ds.Tables(0).Columns(0).ColumnName = "Exit" Then
                    Xml2.Visible = False
                    Exit Sub
                End If
            End If
            If ds.Tables.Count > 1 Then
                ' An empty second table also hides the menu.
                If ds.Tables(1).Rows.Count = 0 Then
                    Xml2.Visible = False
                    Exit Sub
                End If
                ds.Tables(1).TableName = "items"
                '-------creating the nested relationship
                rel = New DataRelation("items", ds.Tables(0).Columns(0), ds.Tables(1).Columns(0), True)
                ds.Relations.Add(rel)
                rel.Nested = True
            End If
            'Setting proper table names and relationship
            lintRootTblCnt = ds.Tables.Count - 1
            ' Tables 1 onward are renamed items1, items2 and so on, each linked from its second
            ' column to the next table's first column. For example, with three tables this gives
            ' menus, items1 and items2, joined by the relations "items" and "items1".
            For lintCnt = 1 To lintRootTblCnt
                ds.Tables(lintCnt).TableName = "items" & lintCnt
                If lintCnt + 1 <= ds.Tables.Count - 1 Then
                    rel = New DataRelation("items" & lintCnt, ds.Tables(lintCnt).Columns(1), ds.Tables(lintCnt + 1).Columns(0), True)
                    ds.Relations.Add(rel)
                    rel.Nested = True
                End If
            Next
            ' The numbered table names become element names in the generated XML.
            strXml = ds.GetXml()

            If ds.Tables.Count > 1 Then
                lintRootTblCnt = ds.Tables.Count - 1
                For lintCnt = 1 To lintRootTblCnt
                    ' Every numbered tag is turned back into plain items (start 1, count -1
                    ' replaces all occurrences), so each menu level uses the same element name
                    ' even though the DataSet held distinct table names.
                    strXml = Replace(strXml, "<items" & lintCnt & ">", "<items>", 1, -1)
                    strXml = Replace(strXml, "</items" & lintCnt & ">", "</items>", 1, -1)
                Next
            End If
            ' With no tables at all, Xml2 keeps whatever document and visibility it already had.
            If ds.Tables.Count > 0 Then
                doc.LoadXml(strXml)
                Xml2.Document = doc
                Xml2.Visible = True
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGenerateRpt(ByVal StrReportPath As String)
        Try

            Dim strReportCallScript As String
            ' Backslashes are doubled so the path stays intact inside the single-quoted JavaScript
            ' string. For example, C:\r\a becomes C:\\r\\a.
            StrReportPath = StrReportPath.Replace("\", "\\")
            strReportCallScript = "<script language='javascript'>" & _
  "window.open('" & StrReportPath & "','OpenReport','width=450,height=400,menubar=yes,resizable=yes,status=no,location=no,titlebar=no,scrollbars=yes,modal=yes')" & _
 "</script>"
            ' Using the fixed key "OpenReport" means a second registration in the same request is
            ' ignored.
            Page.RegisterStartupScript("OpenReport", strReportCallScript)

        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcAsgnValToCaptn(ByRef xmlDoc As XmlDocument)
        Try
            Dim StrPgMnuIDVal As String
            ' The menu id is the prefix for each resource key, so an id M1 looks up keys such as
            ' M1_GLHeadId.
            StrPgMnuIDVal = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            ' Each call passes FnAsgnCaptn the XML document, a default English caption, a caption
            ' key and the resource text for that key.
            LTXTPGCaption.Text = FnAsgnCaptn(xmlDoc, "Head Code Creation", "PGCaption", objTdll.FNReadResource(StrPgMnuIDVal & "_PGCaption", strlang, "CAPTION"))
            LTXTGLHeadId.Text = FnAsgnCaptn(xmlDoc, "GL Head ID", "GLHeadId", objTdll.FNReadResource(StrPgMnuIDVal & "_GLHeadId", strlang, "CAPTION"))
            LVLBHeadName.Text = FnAsgnCaptn(xmlDoc, "Head Name", "HeadName", objTdll.FNReadResource(StrPgMnuIDVal & "_HeadName", strlang, "CAPTION"))
            LVLBHeadType.Text = FnAsgnCaptn(xmlDoc, "Head Type", "HeadType", objTdll.FNReadResource(StrPgMnuIDVal & "_HeadType", strlang, "CAPTION"))
            LVLBHeadCatg.Text = FnAsgnCaptn(xmlDoc, "Head Category", "HeadCatg", objTdll.FNReadResource(StrPgMnuIDVal & "_HeadCatg", strlang, "CAPTION"))
            LVLBTopLvlHeadId.Text = FnAsgnCaptn(xmlDoc, "Top Level Head ID", "TopLvlHeadId", objTdll.FNReadResource(StrPgMnuIDVal & "_TopLvlHeadId", strlang, "CAPTION"))
            LCHKPostedHead.Text = FnAsgnCaptn(xmlDoc, "Posted Head", "PostedHead", objTdll.FNReadResource(StrPgMnuIDVal & "_PostedHead", strlang, "CAPTION"))
            LCHKDirectPosting.Text = FnAsgnCaptn(xmlDoc, "Direct Posting", "DirectPosting", objTdll.FNReadResource(StrPgMnuIDVal & "_DirectPosting", strlang, "CAPTION"))
            LCHKMultiCyId.Text = FnAsgnCaptn(xmlDoc, "Multi Currency(Y/N)", "MultiCyId", objTdll.FNReadResource(StrPgMnuIDVal & "_MultiCyId", strlang, "CAPTION"))
            LCBOCyId.Text = FnAsgnCaptn(xmlDoc, "Currency Id", "CyId", objTdll.FNReadResource(StrPgMnuIDVal & "_CyId", strlang, "CAPTION"))
            LTXTHasLwLvl.Text = FnAsgnCaptn(xmlDoc, "HasLwLvl", "HasLwLvl", objTdll.FNReadResource(StrPgMnuIDVal & "_HasLwLvl", strlang, "CAPTION"))
            LTXTCatgId.Text = FnAsgnCaptn(xmlDoc, "CatgId", "CatgId", objTdll.FNReadResource(StrPgMnuIDVal & "_CatgId", strlang, "CAPTION"))
            LTXTCatgName.Text = FnAsgnCaptn(xmlDoc, "CatgName", "CatgName", objTdll.FNReadResource(StrPgMnuIDVal & "_CatgName", strlang, "CAPTION"))
        Catch
            Throw
        End Try
    End Sub
End Class
End Namespace
