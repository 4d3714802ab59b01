Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_ServiceTaxTxnCPV
    '   DESCRIPTION : OM of the service tax cash payment voucher (UL_ServiceTaxTxn_AddCPV): saved as
    '                 the service tax voucher (OM_ServiceTaxTxn), with VchType STCPV.
    '---------------------------------------------------------------------------
    Public Class OM_ServiceTaxTxnCPV
        Inherits OM_ServiceTaxTxn

        Public Sub New()
            MyBase.New()
            FnFixValue("INT_tMiscTxnHdr", "VchType", "STCPV")
        End Sub

    End Class

End Namespace
