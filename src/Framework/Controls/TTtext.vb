Imports System.Globalization

Namespace TTtext.FRW

    '---------------------------------------------------------------------------
    '	CLASS: 	TTtext
    '   DESCRIPTION : Text box of the screens (TXT... text fields, TTN.../TTC... amount and number
    '                 fields). It is a TextBox: Text, Enabled and the rest come from it, and the
    '                 posted value is read back under the control's UniqueID like any TextBox.
    '---------------------------------------------------------------------------
    <ToolboxData("<{0}:TTtext runat=server></{0}:TTtext>")> _
    Public Class TTtext
        Inherits System.Web.UI.WebControls.TextBox

        '---------------------------------------------------------------------------
        '	PROPERTY: 	NumericValue
        '   DESCRIPTION : The text as a number. Digit group commas are ignored ("1,250.50" gives
        '                 1250.5) and an empty box gives 0. Text that is no number throws.
        '---------------------------------------------------------------------------
        Public ReadOnly Property NumericValue() As Double
            Get
                Try
                    Dim StrValue As String = Trim(Text).Replace(",", "")
                    If StrValue = "" Then
                        Return 0
                    End If
                    Return Double.Parse(StrValue, NumberStyles.Float, CultureInfo.InvariantCulture)
                Catch
                    Throw
                End Try
            End Get
        End Property

    End Class

End Namespace
