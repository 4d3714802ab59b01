Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_CRVSO
    Inherits Global.System.Web.UI.Page

End Class
End Namespace
