' Runs the page's designer initialization when Init fires; if it throws, the exception is
' published, an error message is stored in session, and the browser is redirected to a shared
' error page.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HTMLControls
Imports System.Data.SqlClient
Imports TTDateWeb
Imports TTSelector
Imports System.Xml.Xsl
Imports System.String
Imports System.Web.HttpServerUtility

Namespace WELNONO
    Partial Public Class UL_FRWBusnsRuleLink_Add
        Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "
        'NOTE: The following procedure is required by the Web Form Designer
        'Do not modify it using the code editor.
        Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
            Try
                InitializeComponent()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                ' The message goes into Session so it survives the redirect, which starts a new
                ' request.
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
#End Region

    End Class
End Namespace
