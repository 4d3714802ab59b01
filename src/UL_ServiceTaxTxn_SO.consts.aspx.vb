Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_SO
    Inherits System.Web.UI.Page

    ' The parts of HdnPageQryStrVal ("MID|SCR|MPT|ACR") as FnRetPageHdnVal counts them, from 1.
    Private Const MnuId As Integer = 1
    Private Const ScrId As Integer = 2
    Private Const MenuPath As Integer = 3
    Private Const AccessRights As Integer = 4

End Class
End Namespace
