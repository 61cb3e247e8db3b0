Namespace TTtext.FRW
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTtext
    'PURPOSE       : The text box of the screens, with the numeric value of its text
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTtext
        Inherits System.Web.UI.WebControls.TextBox

        '----------------------------------------------------------------------------------------------------------------------
        'PROPERTY      : NumericValue
        'PURPOSE       : The text as a number ("1,234.50" gives 1234.5); 0 for empty or non-numeric text
        '----------------------------------------------------------------------------------------------------------------------
        Public ReadOnly Property NumericValue() As Double
            Get
                Dim dblValue As Double
                If Double.TryParse(Me.Text, System.Globalization.NumberStyles.Float Or System.Globalization.NumberStyles.AllowThousands, _
                                   System.Globalization.CultureInfo.InvariantCulture, dblValue) Then
                    Return dblValue
                End If
                Return 0
            End Get
        End Property
    End Class
End Namespace
