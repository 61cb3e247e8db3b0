' Runs the page's component initialization during Init; on any exception it logs the error, stores
' a message in session state and redirects to a shared error page.
Imports System.Web.UI
Imports TTSelector
Imports TTSelector.WebUserControl


Imports System.Web
Imports TTDateWeb.DateWeb
Imports TTDateWeb.BD
Imports OM_SysAdmin
Imports DAL_SysAdmin

Namespace WELNONO
Partial Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes into Session because the redirect starts a new request, and the
            ' error page can only read it from there.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
