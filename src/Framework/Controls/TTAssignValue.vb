Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTAssignValue
    'PURPOSE       : A control of the screens that only holds its place in the markup; it renders nothing itself
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTAssignValue
        Inherits System.Web.UI.Control
    End Class
End Namespace
