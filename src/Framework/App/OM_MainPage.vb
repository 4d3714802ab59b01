Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO
    ''' <summary>
    ''' The menu navigation of the screens (SAM_tMenu, SAM_tRoleMenu): the menu row above a screen (Up), the top menu
    ''' (Close) and a menu's child rows, each only as far as the user's job role holds the row. The rows carry the
    ''' columns MId, ScrId, MenuPath, AccessRights, link and MnuType; a DataSet without tables means no row.
    ''' StrUnqId is the caller's unique id of the request.
    ''' </summary>
    Public Class OM_MainPage

        ' The role's rows: the menu row joined with the role's rights, for a user who holds that job role.
        Private Const StrRoleMenuSql As String = _
            "SELECT m.MId, COALESCE(m.ScrId, '') AS ScrId, COALESCE(m.MenuPath, '') AS MenuPath, COALESCE(r.AccessRights, '') AS AccessRights, " & _
            "COALESCE(m.Link, '') AS link, COALESCE(m.MnuType, '') AS MnuType, COALESCE(m.MenuName, '') AS MenuName, COALESCE(m.ParentMId, '') AS ParentMId " & _
            "FROM SAM_tMenu m JOIN SAM_tRoleMenu r ON r.MId = m.MId AND r.JobRole = @p1 " & _
            "WHERE EXISTS (SELECT 1 FROM SAM_tUser u WHERE u.UsrId = @p2 AND u.JobRole = @p1) "

        ''' <summary>The menu row above StrMnuId (its parent), when the role holds it.</summary>
        Public Function FnGetUpMenuDetl(ByVal StrUnqId As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
            Try
                Return FnRowsOrNone(New DAComCon().FnGetDataSet(StrRoleMenuSql & _
                    "AND m.MId = (SELECT ParentMId FROM SAM_tMenu WHERE MId = @p0)", StrMnuId, StrJobRole, StrUsrId))
            Catch
                Throw
            End Try
        End Function

        ''' <summary>The top menu row above StrMnuId (the row without a parent it hangs under), when the role holds it.</summary>
        Public Function FnGetTopMenuDetl(ByVal StrUnqId As String, ByVal StrMnuId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As DataSet
            Try
                Return FnRowsOrNone(New DAComCon().FnGetDataSet( _
                    "WITH RECURSIVE up(MId, ParentMId, Depth) AS (SELECT MId, ParentMId, 0 FROM SAM_tMenu WHERE MId = @p0 " & _
                    "UNION ALL SELECT s.MId, s.ParentMId, up.Depth + 1 FROM SAM_tMenu s JOIN up ON s.MId = up.ParentMId WHERE up.Depth < 50) " & _
                    StrRoleMenuSql & "AND m.MId = (SELECT MId FROM up WHERE COALESCE(ParentMId, '') = '' LIMIT 1)", StrMnuId, StrJobRole, StrUsrId))
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The child menu of StrMnuId: table 0 the menu row (MId first), table 1 its child rows the role holds (ParentMId
        ''' first, the column that relates them). When the role does not hold StrMnuId, table 0 has the one column Exit.
        ''' StrToolTxt is the screen's current toolbar action.
        ''' </summary>
        Public Function FnGetChildMnuDetl(ByVal StrUnqId As String, ByVal StrToolTxt As String, ByVal StrUsrId As String, ByVal StrMnuId As String, ByVal StrJobRole As String) As DataSet
            Try
                Dim objDb As New DAComCon
                Dim dsMenus As DataSet = objDb.FnGetDataSet(StrRoleMenuSql & "AND m.MId = @p0", StrMnuId, StrJobRole, StrUsrId)
                If dsMenus.Tables(0).Rows.Count = 0 Then
                    Dim dsExit As New DataSet
                    dsExit.Tables.Add("menus").Columns.Add("Exit")
                    Return dsExit
                End If
                Dim dsItems As DataSet = objDb.FnGetDataSet( _
                    "SELECT ParentMId, MId, ScrId, MenuName, MenuPath, AccessRights, link, MnuType FROM (" & StrRoleMenuSql & _
                    "AND m.ParentMId = @p0 ORDER BY m.SortOrder, m.MId)", StrMnuId, StrJobRole, StrUsrId)
                Dim dtMenus As DataTable = dsMenus.Tables(0)
                dtMenus.TableName = "menus"
                Dim dtItems As DataTable = dsItems.Tables(0)
                dsItems.Tables.Remove(dtItems)
                dtItems.TableName = "items"
                dsMenus.Tables.Add(dtItems)
                Return dsMenus
            Catch
                Throw
            End Try
        End Function

        Private Shared Function FnRowsOrNone(ByVal dsRows As DataSet) As DataSet
            If dsRows.Tables(0).Rows.Count = 0 Then dsRows.Tables.Clear()
            Return dsRows
        End Function
    End Class
End Namespace
