' Initializes page components on Init, routing any failure to a shared error page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' Kept in session because the redirect below starts a new request, losing page-local
            ' values.
            Session.Item("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
