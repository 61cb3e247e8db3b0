' Runs the page lifecycle and postback handlers for a leave unblock entry screen. Page_Load checks
' the session user and menu access, then rebuilds screen state. On the first request it
' initialises or reloads the dataset, builds captions, fills the combo and replays any parent or
' up action. On postbacks it restores that state from ViewState and Session. Click handlers run
' after Load and obey blnStopEvents, while the message handler settles confirm or cancel outcomes
' using the ViewState flags IsFromPostBack, IsFromEvent and PreTBAction.
Imports System.Web
Imports TTSelector
Imports System.Collections.Generic
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports TTDateWeb
Imports TTDateWeb.TTControl
Imports TTText

Namespace WELNONO
Partial Public Class UL_UserLeaveUnBlock_Add
    Inherits System.Web.UI.Page

#Region "Declarations"

#End Region

#Region "PageEvents"

    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strKeepSessionAlive As String
        Try
            ' The client timer is Session.Timeout minutes converted to milliseconds, so a 20
            ' minute timeout gives 1,200,000 ms before FnSessionEnded is called.
            strKeepSessionAlive = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strKeepSessionAlive)

            ' An empty user id sends the browser to login, and blnStopEvents stops the click
            ' handlers, which run after Load in the same request.
            If Session("evUsrId") = "" Then
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                blnStopEvents = True
                Exit Sub
            End If

            ' IsChildPage is worked out only on the first request and then read back from
            ' ViewState, because page fields do not survive between requests.
            If Not Page.IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If
            Dim strRes As String()
            Session("UNQID") = Session.SessionID
            ' Any first element other than "-1" counts as a denial, and the second element carries
            ' the message to show.
            strRes = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If Not strRes(0) = "-1" Then
                ' The first denial shows the message page and sets the flag; on the next denied
                ' request ProcBtnUp navigates away instead of showing the message again.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = strRes(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If

            ' The screen type is copied from Session into ViewState and then cleared from Session,
            ' so it applies only to this page instance.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' Re-registers the OM task group kept in ViewState on every request that has one.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            If Not Page.IsPostBack Then
                BtnParent.Visible = False
                BtnClose.Visible = False
                ' An operation tag starting with "V" reuses the dataset held in session instead of
                ' initialising a new one.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()

                Else
                    GetDsfldsFrmSession()

                End If
                ProcAsgnEntValues()
                ' Caption XML is built once, filled with values, and cached in objOMan and
                ' ViewState, so postbacks restore it without rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml()
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                Dim StrOprtnFromDate As String = Format(Me.TTDFromDate.Text, Global_asax.DateFormat)
                Dim STROprtnToDate As String = Format(Me.TTDToDate.Text, Global_asax.DateFormat)

                FnFillcombo(CBOBlockStatus, "LEAVEREASON")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                ' BtnTriggered is set in an earlier request by BtnParent_ServerClick or
                ' btnHdnErrMsg_ServerClick and removed before use, so each trigger acts only once.
                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's saved toolbar action is read from a key prefixed with this
                        ' page's name and restored as the operation tag before the dataset is
                        ' reloaded.
                        FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN"), False)

                        GetEntColFrmStorage()

                        GetDsfldsFrmSession()
                        ' Session("Dsflds") must be filled before the task and toolbar replay,
                        ' then read back into dsFlds and removed, so the final FnRetriveFromDs
                        ' shows the replayed data.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page shows Parent and reloads from session variables; a top-level
                    ' page shows Close and cancels when the toolbar value is empty or "Z".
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
                    Dim objRes As Object
                    objRes = FnPageInitFuncs()
                    ' Any result other than "-1" is a message to show; IsFromPostBack is set so
                    ' that dismissing it leads btnHdnErrMsg_ServerClick to ProcBtnUp.
                    If objRes <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Every path that reaches here writes entity columns and the dataset back into storage
            ' for the next request.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Exceptions are published, turned into a session error message, and the response is
            ' redirected to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim strScrptMsg As String
        Dim strCurPageName As String
        Try
            strCurPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Page.IsPostBack Then
                ' These keys were used during Load and are cleared on first render so they do not
                ' carry into later page loads.
                If Not Session(strCurPageName + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strCurPageName + "PrntTlBarAXN")
                End If
                If Not Session(strCurPageName + "CALLED") Is Nothing Then
                    Session.Remove(strCurPageName + "CALLED")
                End If
            End If
            ' FnExecuteTask runs here only when no "ExecuteTask" script was registered earlier in
            ' this request, which avoids registering it twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' fnOnProcessEnd is registered on every render, including postbacks.
            strScrptMsg = "<script language=JavaScript>"
            strScrptMsg &= "fnOnProcessEnd();<"
            strScrptMsg &= "/script>"
            RegisterStartupScript("OnProcessEnd", strScrptMsg)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Toolbar Button events"
    Private Sub btnToolHidden_ServerClick(ByVal s As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal s As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim objRes As Object
            Dim StrJS As String
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' "-1" means there is nothing to report; otherwise "True#btnHidden" records the source
            ' button so the message handler can later return focus to it.
            objRes = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If objRes <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue is emitted as a startup script.
            If FnRtnColValue("evOMSplValue") <> "" Then
                StrJS = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrJS)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal s As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' A value of "1" resets both the current and previous toolbar values to "Z" before
            ' reverting to the previous action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnUp()
            ' BtnTriggered is set after ProcBtnUp so that the next page load runs the parent
            ' restore branch in Page_Load.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub BtnClose_ServerClick(ByVal s As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGetIt_ServerClick(ByVal s As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Page Specified Functions"

#End Region

#Region "OM event returned function"

#End Region

#Region "TBar link up methods"

#End Region

#Region "Messae Page events"

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        ' This check sits outside the Try, so a stopped request leaves before any local state is
        ' touched.
        If blnStopEvents Then Exit Sub
        Dim strBtnStat As String
        Dim arrBtn() As String
        Try
            strBtnStat = HdnErrMsgvalue.Value
            ' "Y" means the user confirmed: override is allowed, the tag reverts to PreTBAction,
            ' the toolbar action is replayed, and the value is cleared so it is not applied again.
            If strBtnStat = "Y" Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' This path follows an access denial or a failed page init; the page goes up,
                ' child pages mark BtnUp for the next load, and the flag is reset.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If

                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into "True" and "btnHidden", so the
                    ' flag becomes "True" and focus returns to btnHidden.
                    arrBtn = ViewState("IsFromEvent").Split("#")
                    Select Case arrBtn.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = arrBtn(0)
                        Case 2
                            ViewState("IsFromEvent") = arrBtn(0)
                            SetFocus(arrBtn(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then
                    ' For a "C" action whose message is a Process type on a page with a child, the
                    ' current tag is saved and the previous action is forced to "M".
                    If (ToolTxt.Value = "C") Then
                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' This restores the previous toolbar action: the data is reloaded, then the
                    ' tag and ToolTxt are set back to PreTBAction.
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' When the message came from a button event, only the flag is reset and the
                    ' toolbar state is left as it is.
                    ViewState("IsFromEvent") = "False"
                End If
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
