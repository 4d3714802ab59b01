Imports System.Web.UI.HtmlControls
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
    ''' <summary>
    ''' Plain sign-in stand-in: the user id and password are checked against SAM_tUser. On success the session holds
    ''' the user's entity values (user, job role, branch, product, language, log-in date and time) and the user goes
    ''' on to the main menu; a wrong password or an unknown user is refused on the page.
    ''' </summary>
    Public Class UI_login
        Inherits System.Web.UI.Page

        Protected WithEvents frmLogin As HtmlForm
        Protected WithEvents TXTUsrId As HtmlInputText
        Protected WithEvents TXTPwd As HtmlInputPassword
        Protected WithEvents BtnSignIn As HtmlInputSubmit
        Protected WithEvents LBLMsg As HtmlGenericControl

        ''' <summary>
        ''' Looks up the typed id and password in one parameterized query. A match fills the session
        ''' with the user's entity values and goes on to the main menu. No match leaves the user on
        ''' this page with a message.
        ''' </summary>
        Private Sub BtnSignIn_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSignIn.ServerClick
            Try
                Dim objDb As New DAComCon
                ' The user id is trimmed but the password is sent exactly as typed, so spaces
                ' around a password count. The LEFT JOIN keeps a user whose BrId has no branch
                ' row; the branch columns then come back null and FnStr turns them into session
                ' values.
                Dim dsUsr As DataSet = objDb.FnGetDataSet( _
                    "SELECT u.UsrId, u.JobRole, u.BrId, u.LangId, b.BrName, b.BnkName, b.CmpName, b.BusnsDt, b.BrCyId, b.DefLangId " & _
                    "FROM SAM_tUser u LEFT JOIN SAM_tBranch b ON b.BrId = u.BrId WHERE u.UsrId = @p0 AND u.Pwd = @p1", _
                    Trim(TXTUsrId.Value), TXTPwd.Value)
                ' An unknown id and a wrong password both give zero rows, so both get the same
                ' message.
                If dsUsr.Tables(0).Rows.Count = 0 Then
                    LBLMsg.InnerText = "The user id or the password is wrong."
                    Exit Sub
                End If

                ' Only the first matching row is read.
                Dim drUsr As DataRow = dsUsr.Tables(0).Rows(0)
                Dim StrLang As String = clsUIFunctions.FnStr(drUsr("LangId"))
                ' The user's own language wins; when it is empty, the branch's default language is
                ' used instead.
                If StrLang = "" Then StrLang = clsUIFunctions.FnStr(drUsr("DefLangId"))
                ' The clock is read once, so evLogDt, evLogTime and evDateTime all describe the
                ' same instant and cannot fall on either side of midnight.
                Dim dtNow As DateTime = Now

                Session("evUsrId") = clsUIFunctions.FnStr(drUsr("UsrId"))
                Session("evJobRole") = clsUIFunctions.FnStr(drUsr("JobRole"))
                Session("evBrId") = clsUIFunctions.FnStr(drUsr("BrId"))
                Session("evBrName") = clsUIFunctions.FnStr(drUsr("BrName"))
                Session("evBnkName") = clsUIFunctions.FnStr(drUsr("BnkName"))
                Session("evCmpName") = clsUIFunctions.FnStr(drUsr("CmpName"))
                Session("evBusnsDt") = clsUIFunctions.FnStr(drUsr("BusnsDt"))
                Session("evBrCyId") = clsUIFunctions.FnStr(drUsr("BrCyId"))
                Session("evBrDefLangId") = clsUIFunctions.FnStr(drUsr("DefLangId"))
                Session("evUsrBrwLang") = StrLang
                Session("evPrdDesc") = clsUIFunctions.FnStr(objDb.FnExecScalar("SELECT PrdName FROM SAM_tProduct WHERE PrdId = @p0", "FAS"))
                Session("evLogDt") = Format(dtNow, Global_asax.DateFormat)
                Session("evLogTime") = Format(dtNow, "HH:mm:ss")
                ' evDateTime is the application date format followed by the time; the report page
                ' passes it to the menu check.
                Session("evDateTime") = Format(dtNow, Global_asax.DateFormat & " HH:mm:ss")

                Dim objAudTrl As New DAL_AuditTrial
                ' Writes the sign-in to the audit trail under the session id, the user and the log
                ' date.
                objAudTrl.FnCallFrmUIInsertAudit(Session.SessionID, "Screen", Session("evUsrId"), "UI_login", Session("evLogDt"), "SignIn")

                ' Redirect with False does not end the request by aborting the thread. The main
                ' menu accepts the visitor because evUsrId is now set.
                Response.Redirect("/UI_MainMenu.aspx", False)
            Catch
                Throw
            End Try
        End Sub
    End Class
End Namespace
