Namespace WELNONO
Partial Class UL_ViewEODStatus_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' The parts of HdnPageQryStrVal ("MID|SCR|MPT|ACR") by their position as FnRetPageHdnVal takes it
    ''' (1 the menu id, 2 the screen, 3 the menu path, 4 the access rights).
    ''' </summary>
    Private Enum Enu_HQSTRS
        MID = 1
        SCR = 2
        MPT = 3
        ACR = 4
    End Enum

    ''' <summary>The tables of the screen's dataset (dsFlds) by name.</summary>
    Private Enum Enu_XMLReadWrite
        TBLOMTASK
    End Enum

End Class
End Namespace
