' Runs component setup at page initialization and, if setup throws, logs the exception, stores an
' error message in session and redirects to a shared error page.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports TTSelector

Imports TTDateWeb
Imports TTDateWeb.Date
Imports System.Web.Configuration

Imports TT = WELNONOFRW.FRW
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTUtility
Imports TTtext.FRW

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

#Region "\OperationCode\PreREndering\Code"
#End Region
#Region "Page_Init"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            TT.TTErrorHandler.ExceptionManager.Publish(ex)

            ' The message goes in session because the error page is reached by a new request after
            ' the redirect.
            Session("TTErrMsg") = TT.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)

            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
