Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Activator
Imports System.Web.script.serialization
Imports TTUtils
Imports TTUtils.CommonUtils
Imports TTUtils.Web.CommonUtils
Imports TTUtils.UL_MiscTrans_Add
Namespace WELNONO
Partial Class UL_MiscTrans_Add_CPVST
    Inherits System.Web.UI.Page

End Class
End Namespace
