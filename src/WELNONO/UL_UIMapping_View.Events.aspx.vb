' Server-side click handlers for the page's hidden and navigation buttons, each of which returns
' at once when blnStopEvents is set and otherwise hands off to page helpers. Any exception is
' published, turned into a message stored in session and followed by a redirect to the shared
' error page. State passes between postbacks through the ViewState keys IsFromEvent,
' IsFromPostBack and PreTBAction and through the hidden fields ToolTxt and HdnErrMsgvalue.
' btnHidden can leave IsFromEvent as "True#btnHidden", and btnHdnErrMsg later reads that value to
' restore focus and to skip rolling back to the previous toolbar action.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTSelector
Imports System.Data
Imports System.Data.SqlClient
Imports TTtext
Imports TTDateWeb
Imports TTDataAccess
Imports System.Web.UI.HtmlControls
Imports System.Object
Imports WELNONOFRW
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.Mail
Imports WELNONOFRW.FRW.OM.[Object]
Imports WELNONO.OM
Imports DAL_SysAdmin.DAL.SysAdmin
Imports OM_SysAdmin.OM.SysAdmin
Namespace WELNONO
    Partial Public Class UL_UIMapping_View
        Inherits System.Web.UI.Page

        Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                Dim StrRtn As Object
                btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
                ' StrRtn is an Object, so the comparison with "-1" below is a late-bound string
                ' comparison of whatever the event routine returned.
                StrRtn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
                If StrRtn <> "-1" Then
                    ' The part after "#" names the control that btnHdnErrMsg will focus, and the
                    ' leading "True" stops that handler from reverting to PreTBAction.
                    ViewState("IsFromEvent") = "True#btnHidden"
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)
                    FnGetOMTaskGroup(dsFlds)
                Else
                    ' A "-1" result reloads values from the dataset and copies OM values into
                    ' session before any special script is emitted.
                    FnRetriveFromDs()
                    FnAssgnSessValFrmOM()

                    If FnRtnColValue("evOMSplValue") <> "" Then
                        Dim lv_strScript As String
                        lv_strScript = (FnRtnColValue("evOMSplValue"))

                        ' The evOMSplValue text is registered under the key "btnHidden", so a
                        ' second registration with that key in the same request is ignored.
                        RegisterStartupScript("btnHidden", lv_strScript)
                    End If
                End If
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                ' Inside the Catch block, Err.Number and Err.Description describe the exception
                ' just caught.
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
        Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub

                ' A value of "1" sets both the current and the previous toolbar code to "Z" and
                ' reverts. Any other value runs the toolbar action held in ToolTxt.
                If HdnErrMsgvalue.Value = "1" Then
                    ToolTxt.Value = "Z"
                    PrevToolTxt.Value = "Z"
                    FnChangeToPreTBAction()
                Else
                    FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ProcBtnUp()
                ' This is set only after ProcBtnUp returns without error, so a failure leaves the
                ' previous BtnTriggered value in place.
                Session("BtnTriggered") = "BtnParent"
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ProcBtnClose()
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnGetIt.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                FnGetIt()
            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnHdnErrMsg.ServerClick
            Try
                If blnStopEvents Then Exit Sub


                Dim lv_HdnErrMsgValue As String
                Dim strFrmEvent As String
                Dim retVarr() As String
                lv_HdnErrMsgValue = HdnErrMsgvalue.Value


                ' "Y" turns on blnAllowOverride, restores evOprtnTag to the previous action and
                ' re-runs the current toolbar action. The flag is then cleared so a later postback
                ' does not repeat the override.
                If lv_HdnErrMsgValue = "Y" Then
                    blnAllowOverride = True
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    FnToolbarActions(ToolTxt.Value.Trim(), True)
                    HdnErrMsgvalue.Value = ""
                Else
                    ' When the postback marker is set, this path goes up one level, clears the
                    ' marker and skips all of the event and rollback handling below.
                    If ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        If IsChildPage = True Then
                            Session("BtnTriggered") = "BtnUp"
                        End If
                        ViewState("IsFromPostBack") = "False"
                        Exit Sub
                    End If

                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        retVarr = ViewState("IsFromEvent").Split("#")
                        ' Example: "True#btnHidden" splits into two parts, so the value becomes
                        ' "True" and btnHidden gets focus. A value with three or more parts is
                        ' left unchanged.
                        Select Case retVarr.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = retVarr(0)
                            Case 2
                                ViewState("IsFromEvent") = retVarr(0)
                                SetFocus(retVarr(1))
                        End Select
                    End If
                    If ViewState("IsFromEvent") <> "True" Then

                        ' For action "C", a Process-type message on a page with child pages stores
                        ' the current evOprtnTag and forces PreTBAction to "M", so the rollback
                        ' below lands on "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                                If (blnHasChildPage) Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If

                        ' Rollback order matters: reload from the dataset, reset evOprtnTag and
                        ' ToolTxt to the previous action, mark the record as modified, then switch
                        ' the toolbar back.
                        FnRetriveFromDs()
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ToolTxt.Value = ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()
                    Else
                        ' The marker is reset so the next error-message postback performs the
                        ' normal rollback.
                        ViewState("IsFromEvent") = "False"
                    End If
                End If

            Catch ex As Exception
                ExceptionManager.Publish(ex)
                Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

    End Class
End Namespace
