Option Strict On
Option Explicit On


Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits Global.System.Web.UI.Page

End Class
End Namespace
