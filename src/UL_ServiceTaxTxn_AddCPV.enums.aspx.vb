Namespace WELNONO
Partial Public Class UL_ServiceTaxTxn_AddCPV
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The place of each entity variable in ColnEntVar, in the order procInitEntVar fills them.
    ''' </summary>
    Private Enum eEntVar
        evUsrId
        evJobRole
        evLogDt
        evLogTime
        evMnuId
        evScrId
        evOprtnTag
        evRecStatus
        evTaskName
        evBrId
        evBrName
        evBusnsDt
        evBrCyId
        evBrDefLangId
        evAccessRights
        evDateTime
        evUsrBrwLang
        evGenUniqueID
        evOMSplValue
        evOMSessionValue
        evCmpName
        evRecModifiedStatus
        evModifiedBy
        evModifiedDate
    End Enum

    ''' <summary>
    ''' The parts of HdnPageQryStrVal ("MID|SCR|MPT|ACR") as FnRetPageHdnVal counts them, from 1.
    ''' </summary>
    Private Enum eHdnQryStr
        MenuId = 1
        ScreenID = 2
        MenuPath = 3
        AccessRights = 4
    End Enum

End Class
End Namespace
