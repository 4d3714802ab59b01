Namespace WELNONO.FAS.DAL
    ''' <summary>The data layer of the Ready for EOD screen; the screen calls nothing on it but New.</summary>
    Public Class DAL_ReadyForEOD
    End Class
End Namespace
