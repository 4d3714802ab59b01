Imports System.Reflection
Imports System.Web.UI.HtmlControls
Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO
    ''' <summary>
    ''' Stand-in for the report server, which is not rebuilt here. A screen's Print opens the URL that its OM answers
    ''' (OM_Base: /Includes/Report.aspx?SCR=screen&amp;KEY=key...); this page shows that record's rows as the screen's OM
    ''' (the type of the screen's objOMan) reads them, main table first, as plain tables under the screen's caption.
    ''' The user must be signed in and may open the screen (ClsSecurity).
    ''' </summary>
    Public Class Report
        Inherits System.Web.UI.Page

        Protected WithEvents LBLCaption As HtmlGenericControl
        Protected WithEvents DIVRows As HtmlGenericControl

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim StrScr As String = Request.QueryString("SCR")
            Dim StrErr As String = ""
            If New SAM.ClsSecurity().FuncisMnuValid(Session.SessionID, CStr(Session("evUsrId")), StrScr, CStr(Session("evDateTime")), CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErr)(0) <> "-1" Then
                Dim xmlErr As New XmlDocument
                xmlErr.LoadXml(StrErr)
                DIVRows.InnerText = xmlErr.DocumentElement.InnerText
                Exit Sub
            End If
            LBLCaption.InnerText = CStr(New DAComCon().FnExecScalar("SELECT COALESCE(r.ResValue, m.MenuName) FROM SAM_tMenu m LEFT JOIN FRW_tResource r " & _
                "ON r.ResKey = m.MId || '_PGCaption' AND r.ResType = 'CAPTION' AND r.LangId = 'EN' WHERE m.ScrId = @p0", StrScr))
            Dim typPage As Type = GetType(Report).Assembly.GetType("WELNONO." & StrScr)
            Dim fldOM As FieldInfo = If(typPage Is Nothing, Nothing, typPage.GetField("objOMan", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic))
            Dim dsRec As DataSet = Nothing
            If Not fldOM Is Nothing AndAlso GetType(FAS.OM.OM_Base).IsAssignableFrom(fldOM.FieldType) Then
                dsRec = CType(Activator.CreateInstance(fldOM.FieldType), FAS.OM.OM_Base).FnReadRecord(Request.QueryString.GetValues("KEY"))
            End If
            If dsRec Is Nothing Then
                DIVRows.InnerText = "No record found."
                Exit Sub
            End If
            Dim sbHtml As New Text.StringBuilder
            For Each dt As DataTable In dsRec.Tables
                sbHtml.Append("<table border=""1"" id=""" & HttpUtility.HtmlAttributeEncode(dt.TableName) & """><tr>")
                For Each dc As DataColumn In dt.Columns
                    sbHtml.Append("<th>" & HttpUtility.HtmlEncode(dc.ColumnName) & "</th>")
                Next
                sbHtml.Append("</tr>")
                For Each dr As DataRow In dt.Rows
                    sbHtml.Append("<tr>")
                    For Each objVal As Object In dr.ItemArray
                        sbHtml.Append("<td>" & HttpUtility.HtmlEncode(Convert.ToString(objVal, Globalization.CultureInfo.InvariantCulture)) & "</td>")
                    Next
                    sbHtml.Append("</tr>")
                Next
                sbHtml.Append("</table><br>")
            Next
            DIVRows.InnerHtml = sbHtml.ToString()
        End Sub
    End Class
End Namespace
