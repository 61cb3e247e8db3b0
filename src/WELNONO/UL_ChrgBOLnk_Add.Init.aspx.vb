' Runs the page's component setup during Init; on failure it publishes the exception, saves an
' error message in session and redirects to the shared error page.
Imports WELNONOFRW.FRW
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' The error page reads the message saved in session just above, so it must be set
            ' before this redirect ends the response.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
