Namespace WELNONOFRW.FRW.CBS_Config
    ''' <summary>The configuration object the enquiry screens hold as objCnStr; they call no member of it.</summary>
    Public Class CBS_Config
    End Class
End Namespace
