Namespace WELNONO
    ''' <summary>
    ''' The application class of Global.asax. The screens format every date they show and send with DateFormat.
    ''' </summary>
    Public Class Global_asax
        Inherits System.Web.HttpApplication

        Public Shared DateFormat As String = "dd/MM/yyyy"

    End Class
End Namespace
