Option Strict On
Option Explicit On


Namespace WELNONO
Partial Public Class UL_MiscTrans_BRV_Add_bulk
    Inherits System.Web.UI.Page

End Class
End Namespace
