' Code-behind for a screen page whose Page_Load decides whether the request may run at all, then
' either builds fresh screen state or restores it. The login check and the menu-permission check
' set blnStopEvents when they fail, because Load runs before the postback toolbar handler, which
' then does nothing. State survives between requests in two places: the caption XML and schema go
' in ViewState, and the entity collection and dsFlds go to storage and Session at the end of each
' completed Load. Page_PreRender clears per-page Session keys, runs the task script if it is not
' yet registered, and always registers the client fnOnProcessEnd call.
#Region "Imports"
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports TTDataAccess.FRW.TTDataAccess
#End Region

Namespace WELNONO
    Partial Public Class UL_UIMapping_View
        Inherits System.Web.UI.Page

#Region "Local Variable Declarations and Function Calls"

#End Region

#Region "Toolbar Events"

        ''' <summary>
        ''' btnToolHidden_ServerClick is used for handling all Toolbar 
        ''' click inside the page 
        ''' </summary>
        Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
            Try
                ' Page_Load sets this flag when the user is not logged in or the menu check fails,
                ' so the toolbar action from ToolTxt is skipped.
                If blnStopEvents Then Exit Sub
                FnToolbarActions(ToolTxt.Value.Trim(), False)
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                ' The error text is parked in Session so the shared error page can show it after
                ' the redirect.
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

#Region "Web Form Designer Generated Code"

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
            ' Same publish, store-message and redirect pattern as the other handlers, so a failure
            ' in InitializeComponent also ends on the error page.
            Try
                InitializeComponent()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

        Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim strScript As String
            Dim arrMenuRtn() As String
            Dim strLoginScript As String
            Dim xmlCaption As XmlDocument
            Dim objInitRtn As Object
            Try
                ' Session.Timeout is in minutes and setTimeout needs milliseconds, so 20 minutes
                ' becomes 20 * 60 * 1000 = 1,200,000 and the client's FnSessionEnded fires when
                ' the server session would expire.
                strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & CStr(Session.Timeout * 60 * 1000) & ")</script>"
                RegisterStartupScript("SessionExp", strScript)
                ' An empty user id means no login; the page only registers a redirect script to
                ' the login page and stops all further processing.
                If Session("evUsrId") = "" Then
                    strLoginScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                    RegisterStartupScript("Login", strLoginScript)
                    blnStopEvents = True
                    Exit Sub
                End If
                ' Child-page detection and screen session setup run once, on the first GET;
                ' postbacks reuse the IsChildPage value kept in ViewState.
                If Not IsPostBack Then
                    FnVerifyChildPage()
                    FnInitScrSessions()
                Else
                    IsChildPage = CBool(ViewState("IsChildPage"))
                End If
                Session("UNQID") = Session.SessionID
                ' A result of "-1" in element 0 means the menu is allowed; any other value is a
                ' refusal, and element 1 then holds the message to show.
                arrMenuRtn = objSecurity.FuncisMnuValid(CStr(Session("UNQID")), CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErrMsg)
                If arrMenuRtn(0) <> "-1" Then
                    ' The first refusal shows the message page and sets IsFromPostBack; a later
                    ' request carrying that flag calls ProcBtnUp instead of showing the message
                    ' again.
                    If ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        blnStopEvents = True
                        Exit Sub
                    End If
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = arrMenuRtn(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
                ' evScrType is read once: it is copied into ViewState and the hidden field, then
                ' blanked in Session so later page loads do not pick it up.
                If Session("evScrType") <> Nothing And Trim(CStr(Session("evScrType"))) <> "" Then
                    ViewState("ScrType") = Trim(CStr(Session("evScrType")))
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(CStr(ViewState("ScrType")))
                End If
                GetEntColFrmStorage()
                ProcRefreshSessions()
                If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(CStr(ViewState("OMTaskGroup")), False)
                If Not IsPostBack Then
                    BtnParent.Visible = False
                    BtnClose.Visible = False
                    ' An evOprtnTag starting with "V" reloads the existing dataset from Session,
                    ' and any other tag builds a fresh dataset and entity variables.
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        FnInitDataset()
                        procInitEntVar()
                    Else
                        GetDsfldsFrmSession()
                    End If
                    ProcAsgnEntValues()
                    ' The caption XML is built, filled with values, serialized back and cached in
                    ' objOMan and ViewState together with the dataset schema, so postbacks restore
                    ' both without rebuilding them.
                    StrXmlCaption = FnXMLforCaption()
                    xmlCaption = New XmlDocument
                    xmlCaption.LoadXml(StrXmlCaption)
                    ProcAsgnValToCaptn(xmlCaption)
                    StrXmlCaption = xmlCaption.InnerXml
                    objOMan.ScrXmlCaption = StrXmlCaption
                    ViewState("StrXmlCaption") = StrXmlCaption
                    StrDetXmlSchema = dsFlds.GetXmlSchema()
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    ViewState("StrDetXmlSchema") = StrDetXmlSchema
                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()
                    ' BtnTriggered marks a return from another page; it is removed before acting,
                    ' so the matching branch runs only once.
                    If Not Session("BtnTriggered") Is Nothing Then
                        If Session("BtnTriggered") = "btnGetIt" Then
                            Session.Remove("BtnTriggered")
                            FnGetItAction()
                        ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                            Session.Remove("BtnTriggered")
                            Session.Remove("PrntIDs")
                            ' The saved parent toolbar action, stored under this page's key
                            ' (element 2 of the hidden value), becomes the operation tag again
                            ' before the task and toolbar action are replayed.
                            FnChangeColValues("evOprtnTag", CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")), False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                            FnExecuteTask(False)
                            FnRetriveFromDs()
                            ToolTxt.Value = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                            FnToolbarActions(ToolTxt.Value, True)
                            ' The dataset copied into Session("Dsflds") is reloaded after the
                            ' replayed toolbar action, then the temporary key is dropped and the
                            ' fields are refilled from it.
                            dsFlds = CType(Session("Dsflds"), DataSet)
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        If IsChildPage Then
                            BtnParent.Visible = True
                            FnInitDataset()
                            FnRetSessionVar()
                        Else
                            BtnClose.Visible = True
                            ' On a top-level page, an empty or "Z" toolbar code runs the cancel
                            ' action before the init functions.
                            If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                        End If
                        objInitRtn = FnPageInitFuncs()
                        ' Any init result other than "-1" shows the message page for the current
                        ' operation letter and exits, which skips saving state at the end of Load.
                        If objInitRtn <> "-1" Then
                            ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub
                        End If
                        FnRetriveFromDs()
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                Else
                    StrDetXmlSchema = CStr(ViewState("StrDetXmlSchema"))
                    StrXmlCaption = CStr(ViewState("StrXmlCaption"))
                    objOMan.ScrXmlCaption = StrXmlCaption
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    GetEntColFrmStorage()
                    GetDsfldsFrmSession()
                End If
                ' Every Load that reaches this point writes the entity collection and dataset
                ' back, so the next postback's Get calls can find them.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
            Dim strScript As String
            Dim strPageKey As String
            Try
                strPageKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                If Not IsPostBack Then
                    ' On the first render, the page-keyed PrntTlBarAXN and CALLED entries have
                    ' already been used by Load, so they are removed and do not affect later
                    ' loads.
                    If Not Session(strPageKey & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPageKey & "PrntTlBarAXN")
                    If Not Session(strPageKey & "CALLED") Is Nothing Then Session.Remove(strPageKey & "CALLED")
                End If
                ' Skipping the call when ExecuteTask is already registered keeps the task script
                ' from being emitted twice in one response.
                If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
                strScript = "<script language=JavaScript>"
                ' The closing tag is built by joining "<" and "/script>"; the registered string is
                ' a normal script block that calls fnOnProcessEnd on every request.
                strScript &= "fnOnProcessEnd();<"
                strScript &= "/script>"
                RegisterStartupScript("OnProcessEnd", strScript)
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

    End Class
End Namespace
