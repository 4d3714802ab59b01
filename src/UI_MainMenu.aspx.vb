Imports System.Web.UI.HtmlControls
Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO
    ''' <summary>
    ''' The main menu (menu row FAS): a link to each screen row (MnuType 'S') the signed-in user's job role may open,
    ''' with the screen's page values in the query string (MID, SCR, MPT, ACR). A visitor who is not signed in goes to
    ''' the sign-in page; Sign out ends the session.
    ''' </summary>
    Public Class UI_MainMenu
        Inherits System.Web.UI.Page

        Protected WithEvents frmMainMenu As HtmlForm
        Protected WithEvents LBLPrdDesc As HtmlGenericControl
        Protected WithEvents LBLUsrInfo As HtmlGenericControl
        Protected WithEvents ULMenu As HtmlGenericControl
        Protected WithEvents LnkSignOut As HtmlAnchor

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Try
                If Request.QueryString("SignOut") = "Y" Then
                    Session.Abandon()
                    Response.Redirect("/UI_login.aspx", False)
                    Exit Sub
                End If
                If CStr(Session("evUsrId")) = "" Then
                    Response.Redirect("/UI_login.aspx", False)
                    Exit Sub
                End If

                LBLPrdDesc.InnerText = CStr(Session("evPrdDesc"))
                LBLUsrInfo.InnerText = CStr(Session("evUsrId")) & " (" & CStr(Session("evJobRole")) & "), " & CStr(Session("evBrName")) & ", " & CStr(Session("evBusnsDt"))

                Dim objDb As New DAComCon
                Dim dsMnu As DataSet = objDb.FnGetDataSet( _
                    "SELECT m.MId, COALESCE(m.ScrId, '') AS ScrId, COALESCE(m.MenuName, m.MId) AS MenuName, COALESCE(m.MenuPath, '') AS MenuPath, " & _
                    "COALESCE(m.Link, '') AS Link, COALESCE(r.AccessRights, '') AS AccessRights FROM SAM_tMenu m " & _
                    "JOIN SAM_tRoleMenu r ON r.MId = m.MId AND r.JobRole = @p0 WHERE m.MnuType = 'S' ORDER BY m.SortOrder, m.MId", _
                    CStr(Session("evJobRole")))
                For Each drMnu As DataRow In dsMnu.Tables(0).Rows
                    ' A screen opened from here starts fresh: the values kept for it (see the screens' AsgnEntColintoStorage) go.
                    Session(drMnu("ScrId") & "EntColl") = Nothing
                    Session(drMnu("ScrId") & "Dsflds") = Nothing
                    Dim lnkScr As New HtmlAnchor
                    lnkScr.HRef = drMnu("Link") & "?MID=" & HttpUtility.UrlEncode(drMnu("MId")) & "&SCR=" & HttpUtility.UrlEncode(drMnu("ScrId")) & _
                        "&MPT=" & HttpUtility.UrlEncode(drMnu("MenuPath")) & "&ACR=" & HttpUtility.UrlEncode(drMnu("AccessRights"))
                    lnkScr.InnerText = drMnu("MenuName")
                    Dim liScr As New HtmlGenericControl("li")
                    liScr.Controls.Add(lnkScr)
                    ULMenu.Controls.Add(liScr)
                Next
            Catch
                Throw
            End Try
        End Sub
    End Class
End Namespace
