Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

End Class
End Namespace
