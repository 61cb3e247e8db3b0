Namespace WELNONO
    '----------------------------------------------------------------------------------------------------------------------
    'CLASS         : UI_login
    'PURPOSE       : The login page (the SAM menu). It checks the user with SysAdmin.clsSysUser, fills the session keys
    '                the screens read and returns the user to the screen that sent them here; opened directly, it says
    '                who is logged in and lists the screens. ?LOGOUT=Y ends the session.
    '----------------------------------------------------------------------------------------------------------------------
    Public Class UI_login
        Inherits System.Web.UI.Page

        Protected WithEvents pnlLogin As WebControls.Panel
        Protected WithEvents txtUserId As WebControls.TextBox
        Protected WithEvents txtPassword As WebControls.TextBox
        Protected WithEvents btnLogin As WebControls.Button
        Protected WithEvents lblMsg As WebControls.Label
        Protected WithEvents pnlMenu As WebControls.Panel
        Protected WithEvents lblUser As WebControls.Label
        Protected WithEvents litMenu As WebControls.Literal

        ' The menu this page stands for: its screens are listed once the user is logged in.
        Private Const StrMenuId As String = "SAM"

        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : Page_Load
        'PURPOSE       : Keeps the referring screen from the first request, then shows the form or the menu
        '----------------------------------------------------------------------------------------------------------------------
        Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Try
                If Not IsPostBack Then
                    If Request.QueryString("LOGOUT") = "Y" Then
                        Session.Clear()
                        Session.Abandon()
                    ElseIf Not Request.UrlReferrer Is Nothing AndAlso _
                           Not Request.UrlReferrer.AbsolutePath.EndsWith("/UI_login.aspx", StringComparison.OrdinalIgnoreCase) AndAlso _
                           Not Request.UrlReferrer.AbsolutePath.StartsWith("/Includes/", StringComparison.OrdinalIgnoreCase) Then
                        ' The screen that sent the user here (not the error page); the login postback returns to it.
                        ViewState("Referrer") = Request.UrlReferrer.PathAndQuery
                    End If
                End If
                ProcShowPanels()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, "en", ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : btnLogin_Click
        'PURPOSE       : Checks user id and password (an active user), fills the session keys of the screens: role = the
        '                user's group, branch = BaseStation, language en, dates in Global_asax.DateFormat
        '----------------------------------------------------------------------------------------------------------------------
        Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogin.Click
            Dim cnnLogin As SqlClient.SqlConnection
            Dim objUser As New SysAdmin.clsSysUser
            Dim objGroupUser As New SysAdmin.clsvwGroupUser
            Dim dsGroup As DataSet
            Dim StrUserId As String = txtUserId.Text.Trim
            Dim StrDate As String
            Try
                If StrUserId = "" Or txtPassword.Text = "" Then
                    lblMsg.Text = "Enter the user id and the password."
                    Exit Sub
                End If
                cnnLogin = Global_asax.FnGetConnection()
                Try
                    objUser.cnnCls = cnnLogin
                    objUser.UserId = StrUserId
                    If Not objUser.GetByKey("") OrElse objUser.UserPwd <> txtPassword.Text OrElse Not objUser.Status Then
                        lblMsg.Text = "Wrong user id or password."
                        Exit Sub
                    End If
                    objGroupUser.cnnCls = cnnLogin
                    objGroupUser.UserId = objUser.UserId
                    dsGroup = objGroupUser.GetGroupOfUser()
                Finally
                    cnnLogin.Close()
                End Try

                StrDate = Format(Now.Date, Global_asax.DateFormat)
                Session("evUsrId") = objUser.UserId
                Session("evJobRole") = ""
                If Not dsGroup Is Nothing AndAlso dsGroup.Tables(0).Rows.Count > 0 Then
                    Session("evJobRole") = CStr(dsGroup.Tables(0).Rows(0)("GroupId"))
                End If
                Session("evBrId") = objUser.BaseStation
                Session("evBrName") = objUser.BaseStation
                Session("evBnkName") = System.Configuration.ConfigurationManager.AppSettings("CompanyName")
                Session("evCmpName") = System.Configuration.ConfigurationManager.AppSettings("CompanyName")
                Session("evPrdDesc") = System.Configuration.ConfigurationManager.AppSettings("ProductName")
                Session("evBrCyId") = System.Configuration.ConfigurationManager.AppSettings("BaseCurrency")
                Session("evBusnsDt") = StrDate
                Session("evBrDefLangId") = "en"
                Session("evUsrBrwLang") = "en"
                Session("evLogDt") = StrDate
                Session("evLogTime") = Now.ToString("HH:mm:ss")
                Session("evDateTime") = StrDate & "  " & Now.TimeOfDay.ToString
                Session("UNQID") = Session.SessionID

                If CStr(ViewState("Referrer")) <> "" Then
                    Response.Redirect(CStr(ViewState("Referrer")), False)
                    Exit Sub
                End If
                ProcShowPanels()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, "en", ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        '----------------------------------------------------------------------------------------------------------------------
        'PROCEDURE     : ProcShowPanels
        'PURPOSE       : Shows the login form, or for a logged-in user who is logged in and the screens of the menu
        '                (FRW_tMenu rows under SAM, each opened with ?ACR=&MID=&SCR=&MPT=)
        '----------------------------------------------------------------------------------------------------------------------
        Private Sub ProcShowPanels()
            Dim StrMenu As New System.Text.StringBuilder
            Try
                If CStr(Session("evUsrId")) = "" Then
                    pnlLogin.Visible = True
                    pnlMenu.Visible = False
                    Exit Sub
                End If
                pnlLogin.Visible = False
                pnlMenu.Visible = True
                ' Up and Close of a screen land on this menu: the one-shot flag they set is spent here.
                Session.Remove("BtnTriggered")
                lblUser.Text = HttpUtility.HtmlEncode(Session("evUsrId") & " [" & Session("evJobRole") & "], branch " & Session("evBrId"))

                StrMenu.Append("<ul>")
                For Each drMenu As DataRow In OM_MainPage.FnGetMenuTable().Select("[parent] = '" & StrMenuId & "' AND MnuType = 'S'", "MenuOrder")
                    ' A screen opened from the menu starts afresh: the state its pages keep under its screen id goes.
                    Session.Remove(CStr(drMenu("ScrId")) & "EntColl")
                    Session.Remove(CStr(drMenu("ScrId")) & "Dsflds")
                    StrMenu.Append("<li><a href=""" & HttpUtility.HtmlAttributeEncode(OM_MainPage.FnMenuUrl(drMenu)) & """>" & _
                                   HttpUtility.HtmlEncode(CStr(drMenu("MenuName"))) & "</a></li>")
                Next
                StrMenu.Append("</ul>")
                litMenu.Text = StrMenu.ToString
            Catch
                Throw
            End Try
        End Sub

    End Class
End Namespace
