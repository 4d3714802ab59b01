Imports TTDataAccess.FRW.TTDataAccess

Namespace WELNONO
    ''' <summary>
    ''' The screens' common UI functions: the GetIt box (type a screen's acronym, optionally followed by a mode and
    ''' key values, to open that screen) and the look-up of unauthorised records.
    ''' </summary>
    Public Class clsUIFunctions

        ''' <summary>
        ''' The separator of the given purpose. "GetIt": the separator of the parts typed in the GetIt box
        ''' (ACRONYM~MODE~KEY1~KEY2...) and of the "CALLED" session value the screens split.
        ''' </summary>
        Public Function FnGetDelimiter(ByVal StrPurpose As String) As String
            Try
                Select Case StrPurpose
                    Case "GetIt"
                        Return "~"
                    Case Else
                        Throw New ArgumentException("No delimiter for " & StrPurpose)
                End Select
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' GetIt: finds the menu row whose Acronym is the first part of StrGetIt and checks that the user's job role
        ''' may open it. Returns Nothing when no row has that acronym; HasValues 0 when the role may not open it;
        ''' otherwise HasValues -1 with MnuId, ScreenId, MenuPath, AccessRights, ScrAcronym, ScrType, Mode (second
        ''' part), KeyFields (the parts after it), SplitLength (number of parts) and PageType: the screen's URL, or for
        ''' screen types EV and N opened with a mode, the script that opens the URL in a new window.
        ''' StrScrId is the calling screen.
        ''' </summary>
        Public Function FnGetItCommon(ByVal StrGetIt As String, ByVal StrScrId As String, ByVal StrUsrId As String, ByVal StrJobRole As String) As Collection
            Try
                Dim StrSep As String = FnGetDelimiter("GetIt")
                Dim StrParts() As String = Split(Trim(StrGetIt), StrSep)
                If Trim(StrParts(0)) = "" Then Return Nothing

                Dim objDb As New DAComCon
                Dim dsMnu As DataSet = objDb.FnGetDataSet( _
                    "SELECT m.MId, m.ScrId, m.MenuPath, m.Link, m.Acronym, m.ScrType, r.AccessRights FROM SAM_tMenu m " & _
                    "LEFT JOIN SAM_tRoleMenu r ON r.MId = m.MId AND r.JobRole = @p1 " & _
                    "AND EXISTS (SELECT 1 FROM SAM_tUser u WHERE u.UsrId = @p2 AND u.JobRole = @p1) " & _
                    "WHERE UPPER(m.Acronym) = UPPER(@p0) ORDER BY r.AccessRights IS NULL", Trim(StrParts(0)), StrJobRole, StrUsrId)
                If dsMnu.Tables(0).Rows.Count = 0 Then Return Nothing

                Dim drMnu As DataRow = dsMnu.Tables(0).Rows(0)
                Dim ColnGetIt As New Collection
                If IsDBNull(drMnu("AccessRights")) Then
                    ColnGetIt.Add(0, "HasValues")
                    Return ColnGetIt
                End If

                Dim StrMode As String = ""
                Dim StrKeyFields As String = ""
                If StrParts.Length > 1 Then StrMode = Trim(StrParts(1))
                If StrParts.Length > 2 Then StrKeyFields = String.Join(StrSep, StrParts, 2, StrParts.Length - 2)

                Dim StrScrType As String = FnStr(drMnu("ScrType"))
                Dim StrUrl As String = FnStr(drMnu("Link")) & "?MID=" & HttpUtility.UrlEncode(FnStr(drMnu("MId"))) & _
                    "&SCR=" & HttpUtility.UrlEncode(FnStr(drMnu("ScrId"))) & "&MPT=" & HttpUtility.UrlEncode(FnStr(drMnu("MenuPath"))) & _
                    "&ACR=" & HttpUtility.UrlEncode(FnStr(drMnu("AccessRights")))
                Dim StrPageType As String = StrUrl
                If StrParts.Length > 1 AndAlso (UCase(StrScrType) = "EV" OrElse UCase(StrScrType) = "N") Then
                    ' A browser that blocks the new window (script opens it, not a click) gets the screen in this one.
                    StrPageType = "<script type='text/javascript'>if (!openWindow('" & HttpUtility.JavaScriptStringEncode(StrUrl) & "')) location.href = '" & HttpUtility.JavaScriptStringEncode(StrUrl) & "';</script>"
                End If

                ColnGetIt.Add(-1, "HasValues")
                ColnGetIt.Add(FnStr(drMnu("MId")), "MnuId")
                ColnGetIt.Add(FnStr(drMnu("ScrId")), "ScreenId")
                ColnGetIt.Add(FnStr(drMnu("MenuPath")), "MenuPath")
                ColnGetIt.Add(FnStr(drMnu("AccessRights")), "AccessRights")
                ColnGetIt.Add(FnStr(drMnu("Acronym")), "ScrAcronym")
                ColnGetIt.Add(StrScrType, "ScrType")
                ColnGetIt.Add(StrMode, "Mode")
                ColnGetIt.Add(StrKeyFields, "KeyFields")
                ColnGetIt.Add(StrParts.Length, "SplitLength")
                ColnGetIt.Add(StrPageType, "PageType")
                ' The key goes on to the screens that open the record it names (their ProcRetKeyFldValFrmSes reads it).
                HttpContext.Current.Session("PRIMARYKEY") = If(Replace(StrKeyFields, StrSep, "") <> "", StrKeyFields, Nothing)
                Return ColnGetIt
            Catch
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The id and stage of the unauthorised record of screen StrScrId with key values StrKeyFields. Only the
        ''' screens' private FnGetUnAuthorizedId wrappers call this, and nothing calls those. The unauthorised records
        ''' are each screen OM's (RecStatus U in the OM's own main table, opened with evOprtnTag U), and no data tells
        ''' which table a screen id stands for, so this refuses rather than guess.
        ''' </summary>
        Public Function FnGetUnAuthorizedId(ByVal StrUnqId As String, ByVal StrScrId As String, ByVal StrKeyFields As String) As String()
            Throw New NotSupportedException("Unauthorised records of " & StrScrId & " are opened through the screen's OM (evOprtnTag U).")
        End Function

        ''' <summary>A data value as text; DBNull and Nothing give "".</summary>
        Friend Shared Function FnStr(ByVal objVal As Object) As String
            If objVal Is Nothing OrElse IsDBNull(objVal) Then Return ""
            Return CStr(objVal)
        End Function
    End Class
End Namespace
