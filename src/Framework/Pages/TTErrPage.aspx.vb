Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : TTErrPage
    'PURPOSE       : The error page the screens redirect to after a failure; it shows Session("TTErrMsg")
    '----------------------------------------------------------------------------------------------------------------------
    Public Class TTErrPage
        Inherits System.Web.UI.Page

        Protected WithEvents lblErrMsg As WebControls.Label

        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            lblErrMsg.Text = HttpUtility.HtmlEncode(CStr(Session("TTErrMsg")))
        End Sub

    End Class
End Namespace
