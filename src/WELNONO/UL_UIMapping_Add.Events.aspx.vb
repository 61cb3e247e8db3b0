' Runs the page lifecycle and hidden-button postbacks for one screen. Page_Load checks the login
' and menu access, then builds state on a first request or restores it on a postback. It sets
' blnStopEvents whenever a button handler must not act. ASP.NET runs Load before the click
' handlers and PreRender after them, so the handlers depend on the flag and the state that
' Page_Load leaves behind. ViewState keys (IsFromPostBack, IsFromEvent, PreTBAction) and Session
' keys (BtnTriggered, PrntTlBarAXN) carry decisions from one request to the next, and every
' handler sends exceptions to the shared error page.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Web.UI
Imports System.Web.UI.Page
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Math
Imports WELNONO.SAM

Namespace WELNONO
Partial Public Class UL_UIMapping_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' A new page instance is built for each request, so this starts False every time and only
    ''' Page_Load can set it.
    ''' </summary>
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim strscript, strStartUpScript As String
            ' Session.Timeout is in minutes, so a 20-minute timeout becomes 20 * 60 * 1000 =
            ' 1,200,000 ms before the client calls FnSessionEnded.
            strscript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strscript)

            ' Session returns Object, and VB treats Nothing as equal to "", so a missing user id
            ' also sends the browser to the login page.
            If Session("evUsrId") = "" Then
                strStartUpScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strStartUpScript)
                blnStopEvents = True
                Exit Sub
            End If
            ' Child-page status is worked out only on the first request; postbacks read it back
            ' from ViewState, where FnVerifyChildPage is expected to have stored it.
            If IsPostBack = False Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = Me.ViewState("IsChildPage")
            End If

            Session("UNQID") = Session.SessionID
            ' Access is checked on every request using the session id, the user, the page key
            ' (index 1 of the hidden query value), the current date and time, the branch and the
            ' job role.
            Dim arrParam() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' Any result other than "-1" blocks the page. The first time, the message from element
            ' 1 is shown and IsFromPostBack is marked. The next postback then only calls
            ' ProcBtnUp.
            If arrParam(0) <> "-1" Then
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrParam(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If
            ' The screen type is a one-shot hand-off: it is copied to ViewState and the hidden
            ' field, then cleared in Session so later pages do not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))

            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Me.ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)

            If Not IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                ' An operation tag whose first letter is "V" loads the dataset saved in Session;
                ' any other letter creates a new dataset and entity values.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()

                StrXmlCaption = FnXMLforCaption()
                Dim objDocXML As New Xml.XmlDocument
                objDocXML.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objDocXML)
                StrXmlCaption = objDocXML.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption
                Me.ViewState("StrXmlCaption") = StrXmlCaption
                '************** Cover IN CASE GHU STATUS VALIDATION ****
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")

                        ' The parent's toolbar action is stored under the task key (index 2 of the
                        ' hidden query value). It becomes this page's operation tag before the
                        ' parent data is reloaded.
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"), False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()

                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)

                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' A top-level page with toolbar value "Z" or empty starts in the cancel
                        ' state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    Dim pageinital = FnPageInitFuncs()
                    If pageinital <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If
            Else
                StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                StrXmlCaption = Me.ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Only paths that reach this point save the entity collection and dataset for the next
            ' request.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Each handler follows this pattern: publish the exception, store a language-specific
            ' message in Session("TTErrMsg"), then redirect to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim strScript As String
            Dim strTask As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' The parent hand-off keys are used only by the first render of this task and are
                ' removed so later opens start clean.
                If Session(strTask & "PrntTlBarAXN") Is Nothing = False Then Session.Remove(strTask & "PrntTlBarAXN")
                If Session(strTask & "CALLED") Is Nothing = False Then Session.Remove(strTask & "CALLED")
            End If
            ' FnExecuteTask(True) runs only if nothing earlier in the request registered the
            ' "ExecuteTask" script.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            strScript = "<script language=JavaScript>"
            ' The pieces join into "<script language=JavaScript>fnOnProcessEnd();</script>",
            ' registered on every render.
            strScript = strScript & "fnOnProcessEnd();<"
            strScript = strScript & "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        If blnStopEvents Then Exit Sub
        'ASSGNLOGON
        Try
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub
        'Add Record
        Try
            'TASKGROUPadd
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' "-1" means success. Any other result shows a message and stores "True#btnHidden", so
            ' the message-acknowledge handler refocuses this button and skips restoring the
            ' previous toolbar action.
            Dim EventReturn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If EventReturn <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()

                ' A non-empty evOMSplValue is registered as a startup script exactly as stored.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim strsplValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strsplValue)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            ' A value of "1" resets both the current and previous toolbar values to "Z" before
            ' returning to the previous action, instead of running the GHU toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim strOprType As String = HdnErrMsgvalue.Value
            ' "Y" turns on the override, restores the operation tag from PreTBAction and runs the
            ' toolbar action again. The hidden value is then cleared so the override does not
            ' repeat on a later postback.
            If strOprType = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage = True Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    Me.ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If

                'To fix the multitime trigger of error message in child page.........START
                If Not IsNothing(Me.ViewState("IsFromEvent")) Then
                    Dim strArr() As String = Me.ViewState("IsFromEvent").Split("#")
                    Select Case strArr.Length

                        Case 0
                            Me.ViewState("IsFromEvent") = "False"

                        Case 1
                            Me.ViewState("IsFromEvent") = strArr(0)

                        Case 2
                            Me.ViewState("IsFromEvent") = strArr(0)
                            SetFocus(strArr(1))

                    End Select
                End If

                'To fix the multitime trigger of error message in child page.........END
                If Me.ViewState("IsFromEvent") <> "True" Then

                    'To raise the Child task Die method if process is completed 
                    'One Child Die event raised within the same page...........Start

                    If ToolTxt.Value = "C" Then
                        ' After a "C" action whose message matches "PROCESS", a page with children
                        ' saves its operation tag and sets PreTBAction to "M". The lines below
                        ' then switch the screen to "M".
                        If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If blnHasChildPage = True Then
                                Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                Me.ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If

                    'To raise the Child task Die method if process is completed 
                    'One Child Die event raised within the same page...........END

                    FnRetriveFromDs()
                    ' Puts the screen back to the toolbar action it had before the message, in
                    ' both the operation tag and ToolTxt.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
