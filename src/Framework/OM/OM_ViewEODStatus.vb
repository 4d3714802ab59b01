Namespace WELNONO.FAS.OM

    '---------------------------------------------------------------------------
    '	CLASS: 	OM_ViewEODStatus
    '   DESCRIPTION : OM of the View EOD Status screen (UL_ViewEODStatus_Add), a list: the page
    '                 shows the EOD log through the selector query FAS_sViewEODLog
    '                 (clsWELNONO.FnRtnXMLForTTSel) and saves no record, so it declares no
    '                 table and the record actions are refused (OM012).
    '---------------------------------------------------------------------------
    Public Class OM_ViewEODStatus
        Inherits OM_Base
    End Class

End Namespace
