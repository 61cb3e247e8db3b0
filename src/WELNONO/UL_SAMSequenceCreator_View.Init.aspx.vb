' Runs the page's component setup during Init; if it fails, the error is logged, a message is
' stored in session, and the user is sent to an error page.
Imports System.Web.UI.WebControls
Imports WELNONOFRW.FRW
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

    'Variable Declaration

    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' Redirect with no second argument ends the current response, so the rest of the page
            ' lifecycle does not run after a failed setup.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
