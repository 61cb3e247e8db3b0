Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Web.UI.WebControls.WebControl
Imports Microsoft.VisualBasic
Imports TTLicense
Imports TTFunc
Imports TTExceptionMgr
Imports TTOthers
Imports TTNumText
Imports TTDateText
Imports System.Data.SqlClient
Imports Microsoft.ApplicationBlocks.Data
Imports System.Web.HttpException
Imports System.Math
Imports System.DBNull

Namespace WELNONO
Partial Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

End Class
End Namespace
