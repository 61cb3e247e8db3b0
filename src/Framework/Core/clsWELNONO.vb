Namespace WELNONO.DAL_WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : clsWELNONO
    'PURPOSE       : The data access object every screen holds
    '----------------------------------------------------------------------------------------------------------------------
    Public Class clsWELNONO
        Public Sub New()
        End Sub
    End Class
End Namespace
