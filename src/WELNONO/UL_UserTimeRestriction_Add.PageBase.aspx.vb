Imports TTSelector.FRW
Imports OM.SysAdmin
Imports TTDateWeb

Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page


End Class

End Namespace
