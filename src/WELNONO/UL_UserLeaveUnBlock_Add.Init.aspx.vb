' Handles the page's Init event by running component setup and, if that throws, publishes the
' exception, stores a message in session and redirects to a shared error page.
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONO.CMS.CommonPagebase
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Mail
Imports System.Math
Imports TTFLEmail
Imports TTDateWeb.TimeSpanCalculator
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Namespace WELNONO
Partial Class UL_UserLeaveUnBlock_Add
    Inherits System.Web.UI.Page

#Region "LabelLangByCodeLangFromDLUserWindowPathName"
#End Region
#Region "Page_Init"
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            ' Session keeps the message across the redirect that follows, since the current
            ' request ends there.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' Response.Redirect ends the current response, so nothing after this runs.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
