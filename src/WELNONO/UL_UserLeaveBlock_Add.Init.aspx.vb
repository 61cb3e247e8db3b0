' Runs component setup during page initialization; any exception is logged, turned into a session
' error message and shown on a shared error page.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TTUtils
Imports TTConstant
Imports TTDBCommon
Imports Resources
Imports System.Web.SessionState
Imports TTSelector
Imports TTText
Imports TTDateWeb
Imports SharedDataCache
Imports TTItemSelector

Imports TTNumericText
Imports TTReportGeneral

Imports TTAssignValue

Namespace WELNONO
Partial Public Class UL_UserLeaveBlock_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message goes in session state because the error page is served on a separate
            ' request after the redirect.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            ' Logging and storing the message must come first, since Redirect ends the current
            ' response by default.
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
