' Runs the page's component setup when the page initializes; any exception is published, turned
' into a message kept in session, and the user is redirected to the shared error page.
Imports Microsoft.VisualBasic
Imports System


Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_Add
    Inherits System.Web.UI.Page

#Region "Global Variables"

#End Region

#Region "ErrorHandlers"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message is built from the VB Err number and description plus the exception,
            ' using strlang, and stored in session so it outlives the redirect.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

End Class
End Namespace
