Namespace TTDateWeb.TTControl
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTDateWeb
    'PURPOSE       : The date box of the screens: its text is kept in the screens' date format (Global_asax.DateFormat)
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTDateWeb
        Inherits System.Web.UI.WebControls.TextBox

        '----------------------------------------------------------------------------------------------------------------------
        'PROPERTY      : Text
        'PURPOSE       : A date written in the date format, as d/M/yyyy or as an ISO date (yyyy-MM-dd[THH:mm:ss]) is
        '                kept in the date format; any other text is kept as it is
        '----------------------------------------------------------------------------------------------------------------------
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                Dim dtmValue As Date
                If Date.TryParseExact(Trim(Value), New String() {WELNONO.Global_asax.DateFormat, "d/M/yyyy", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss"}, _
                                      System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtmValue) Then
                    MyBase.Text = dtmValue.ToString(WELNONO.Global_asax.DateFormat, System.Globalization.CultureInfo.InvariantCulture)
                Else
                    MyBase.Text = Value
                End If
            End Set
        End Property
    End Class
End Namespace
