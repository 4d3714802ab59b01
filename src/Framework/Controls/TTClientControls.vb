Namespace TTClientControls

    '---------------------------------------------------------------------------
    '	CLASS: 	TextBox
    '   DESCRIPTION : The client text box the TTtext fields are made from. Screens cast their
    '                 TTtext fields to it (CType(TXTBrId, TTClientControls.TextBox).Text), so
    '                 TTtext.FRW.TTtext inherits it. It is a plain TextBox.
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:TextBox runat=server></{0}:TextBox>")> _
    Public Class TextBox
        Inherits System.Web.UI.WebControls.TextBox

    End Class

End Namespace
