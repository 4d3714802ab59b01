Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_ServiceTaxTxn_SO
    '   DESCRIPTION : OM of the service tax voucher of a standing order (UL_ServiceTaxTxn_SO): saved
    '                 as the service tax voucher (OM_ServiceTaxTxn), with VchType STSO.
    '---------------------------------------------------------------------------
    Public Class OM_ServiceTaxTxn_SO
        Inherits OM_ServiceTaxTxn

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "STSO")
        End Sub

    End Class

End Namespace
