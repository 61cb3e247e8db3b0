' Runs the load, render, button and unload events of an ASP.NET page that edits a field dataset
' and passes parent or child screen state through the Session. Page_Load checks the login and the
' menu permission, then builds or restores the field dataset and the caption XML. It writes both
' back to session storage at the end. Button handlers act only if Page_Load left blnStopEvents
' False, and several of them leave flags in ViewState or the Session that the next request's
' Page_Load or btnHdnErrMsg_ServerClick reads. Every handler publishes exceptions and redirects to
' the shared error page, with the message in Session("TTErrMsg").
Imports System
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState
Imports System.Web.Security
Imports System.Web.Mail
Imports TTSelector
Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTSelectorUtilities
Imports WELNONOFRW.FRW.TTErrorHandler
Imports TTDateWeb.TTDateFunc
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO
Imports System.Type
Imports WELNONOFRW.FRW

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

#Region "Decalarations"

#End Region

#Region " Controls "
#End Region

#Region " Web Form Designer Generated Code "

    ''' <summary>
    ''' Runs InitializeComponent before any other page event, and on failure falls into the same
    ''' publish-and-redirect pattern used by every handler below.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' Err.Number and Err.Description are filled by the VB runtime when the exception is
            ' caught, and the error page reads the combined text from the session.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region

#Region " Page Events "

    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    ''' <summary>
    ''' The order matters: the session and permission checks come first and may set blnStopEvents
    ''' and exit. Data setup follows, and the state is saved to the session last.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' Session.Timeout is in minutes, so it is scaled to milliseconds for setTimeout; a 20
            ' minute timeout gives 20*60*1000 = 1,200,000 ms before FnSessionEnded runs in the
            ' browser.
            Dim StrTimeOutScr As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")" & "</script>"

            'Register the Script to client side code
            RegisterStartupScript("SessionExp", StrTimeOutScr)
            Dim StrChk As String
            ' Under VB loose comparison a missing session value (Nothing) also equals "", so an
            ' absent user id sends the browser to the login page and blocks every button handler
            ' for this request.
            If Session("evUsrId") = "" Then
                StrChk = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrChk)
                blnStopEvents = True
                Exit Sub
            End If

            ' IsChildPage is worked out only on the first request and is kept in ViewState,
            ' because the page fields are rebuilt on each postback and cleared in Page_Unload.
            If Not IsPostBack Then
                'Hide Parent Button if Page is Called from Non-Tree View Pages
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = ViewState("IsChildPage")
            End If

            Session("UNQID") = Session.SessionID
            Dim arrRtnVls As String()
            ' Asks the security object whether this user, branch and job role may open the page,
            ' using part 1 of the hidden query string value and the current date and time; element
            ' 0 is "-1" when access is allowed, otherwise element 1 holds the message.
            arrRtnVls = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), _
           FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), _
            Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), _
            Session("evJobRole"), _
            StrErrMsg)

            ' On a denial the first response shows the message page with mode "PB" and marks
            ' IsFromPostBack. If that flag is already set, the user is sent up with ProcBtnUp
            ' instead; both paths stop the button handlers.
            If arrRtnVls(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                End If
                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrRtnVls(1)
                FnShowMsgPage("PB", False)
                blnStopEvents = True
                Exit Sub
            End If

            ' The screen type is handed over through the session only once: it is copied into
            ' ViewState and the hidden field, then blanked in the session.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

            'Gather Entity Variable Values from the Storage Dataset
            'Entity Variables are Used when exceute a task is Performed
            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' A task group kept in ViewState from an earlier request has its startup registered
            ' again on every load.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If
            If Not IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                'Gather All Fields(from Xml) into Dataset
                If Not (Left(FnRtnColValue("evOprtnTag"), 1) = "V") Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                ' The caption XML and the dataset schema are built once here and kept in
                ' ViewState, so postbacks restore them from there instead of rebuilding them.
                StrXmlCaption = FnXMLforCaption()

                Dim xmlDocc As New XmlDocument()
                xmlDocc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDocc)
                StrXmlCaption = xmlDocc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then 'If Page coming from tree view and Open the page for View

                    ProcViewPgOpenAction()
                End If

                'Begin Parent Child Change
                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' Session keys for the parent hand-off carry part 2 of the hidden query
                        ' string value as a prefix; Page_PreRender removes this toolbar key after
                        ' the first render.
                        Dim StrPrntPgtoolTxt As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")

                        ' With no stored parent toolbar action the sub returns here, which also
                        ' skips the storage writes at the end of Page_Load.
                        If StrPrntPgtoolTxt = "" Then
                            Exit Sub
                        Else
                            FnChangeColValues("evOprtnTag", StrPrntPgtoolTxt, False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            ' The prefixed dataset is parked in Session("Dsflds") while the task
                            ' and toolbar action run, then put back into dsFlds and read into the
                            ' controls again, so the screen ends up showing the stored dataset.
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
                End If
                'End Parent Child Change

                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' A child page shows the parent button and reloads the dataset from session
                    ' variables; otherwise the page shows Close and runs the cancel action when
                    ' the toolbar value is empty or "Z".
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If

                    Dim RtnVal As Object = FnPageInitFuncs()
                    ' Any value other than "-1" from the page initialisation shows the message
                    ' page for the current mode and sets IsFromPostBack, so acknowledging the
                    ' message takes the ProcBtnUp path in btnHdnErrMsg_ServerClick.
                    If RtnVal <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()

                    'Begin Parent Child Change
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    'End Parent Child Change

                End If
            Else
                ' On postback the schema and captions come back from ViewState, and the entity
                ' columns and dataset come back from the session.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Each path that reaches this point saves the entity columns and dataset to the
            ' session, so that later handlers and requests work with the current values.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' Runs after the button handlers, so anything they registered is already in place when it
    ''' checks for scripts.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrErrMsg As String
        Dim strParentRef As String

        Try
            strParentRef = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' The parent toolbar action and CALLED markers are used by Page_Load on the first
            ' request only and are removed once that request has rendered.
            If Not IsPostBack Then
                If Not Session(strParentRef & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strParentRef & "PrntTlBarAXN")
                End If
                If Not Session(strParentRef & "CALLED") Is Nothing Then
                    Session.Remove(strParentRef & "CALLED")
                End If
            End If
            ' The task runs here only if no script keyed "ExecuteTask" is registered yet, which
            ' stops the same task from being registered twice in one response.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' fnOnProcessEnd is registered on every render that completes without error.
            StrErrMsg = "<script language=JavaScript>"
            StrErrMsg += "fnOnProcessEnd();<"
            StrErrMsg += "/script>"
            RegisterStartupScript("OnProcessEnd", StrErrMsg)

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

#End Region

#Region " Control Events "
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' The toolbar letter posted by the client selects the action; the False argument is
            ' the same flag that Page_Load passes as True when it replays a parent action.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' A value other than "-1" means the event raised a message; "True#btnHidden" lets
            ' btnHdnErrMsg_ServerClick later set focus to btnHidden and skip restoring the
            ' previous toolbar action.
            Dim RtnVal As Object = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If RtnVal <> "-1" Then

                ViewState("IsFromEvent") = "True#btnHidden"

                FnShowMsgPage(ToolTxt.Value.Trim, False)

                ' Sub to create group of OM Task
                FnGetOMTaskGroup(dsFlds)

                Exit Sub
            Else
                ' On success the screen is refreshed from the dataset and session values are taken
                ' from the task results, and any script in evOMSplValue is sent to the browser.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim StrPageLoad As String = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrPageLoad)
                End If
            End If
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' A hidden message value of "1" resets both toolbar fields to "Z" and goes back to the
            ' previous action instead of running the requested one.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
                Exit Sub
            End If
            FnGHUToolBarAction(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' ProcBtnUp runs now and the flag is read by Page_Load on the next first-time load to
            ' replay the parent toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Handles the client's answer to a message page; the outcome depends on which request raised
    ''' the message, as recorded in ViewState.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        If blnStopEvents Then Exit Sub
        Dim strArr As String()
        Dim StrMsgText As String
        Try
            StrMsgText = HdnErrMsgvalue.Value
            ' "Y" allows the override, puts back the operation tag saved as PreTBAction and runs
            ' the toolbar action again.
            If StrMsgText = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
                Exit Sub
            End If
            ' A message raised during Page_Load is acknowledged by going up a level; a child page
            ' also leaves "BtnUp" so the next load replays the parent action.
            If ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                ' Begin Parent Child Change
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                '' End Parent Child Change
                ViewState("IsFromPostBack") = "False"
                Exit Sub
            End If
            If Not IsNothing(ViewState("IsFromEvent")) Then
                strArr = ViewState("IsFromEvent").Split("#")

                ' For example "True#btnHidden" splits into two parts: ViewState becomes "True",
                ' focus goes to btnHidden, and the check below then resets the flag to "False".
                Select Case strArr.Length

                    Case 0

                        ViewState("IsFromEvent") = "False"

                    Case 1

                        ViewState("IsFromEvent") = strArr(0)

                    Case 2

                        ViewState("IsFromEvent") = strArr(0)
                        SetFocus(strArr(1))

                End Select
            End If

            If ViewState("IsFromEvent") <> "True" Then

                ' After a "C" action whose returned message has the "Process" type, a page with a
                ' child page keeps the current operation tag in OprtnTagTemp and sets the previous
                ' action to "M".
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If blnHasChildPage Then
                            ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If

                ' Otherwise the screen is reloaded from the dataset, and the operation tag and
                ' toolbar both go back to the previous action, with the record marked as modified.
                FnRetriveFromDs()
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                ToolTxt.Value = ViewState("PreTBAction")
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                ViewState("IsFromEvent") = "False"
            End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Clears the page's fields and object references at the end of each request; values needed
    ''' later must already be in ViewState or the session.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
            ActionTag = Nothing
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = False
            StrRtnErrMsg = Nothing
            StrXmlCaption = Nothing
            StrDetXmlSchema = Nothing
            dsFlds = Nothing
            objAudTrl = Nothing
            objSecurity = Nothing
            ObjWELNONO = Nothing
            objXmlMsg = Nothing
            ObjOmMgr = Nothing
            ColnEntVar = Nothing
            objOMan = Nothing
            IsChildPage = Nothing
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
End Class
End Namespace
