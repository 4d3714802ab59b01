Imports System.Web.UI.WebControls
Namespace TTDateWeb.TTControl

    '---------------------------------------------------------------------------
    '	CLASS: 	TTDateWeb
    '   DESCRIPTION : Date field of the screens (TTD... controls). The date is kept as the text
    '                 the user typed or the server set, in the screen's date format; the screens
    '                 read and write it through Text and switch it with Enabled. It renders one
    '                 text input named by its UniqueID, as a TextBox does.
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:TTDateWeb runat=server></{0}:TTDateWeb>")> _
    Public Class TTDateWeb
        Inherits TextBox

    End Class

End Namespace
