' Runs the page lifecycle and hidden-button postbacks for a business-operations entity screen.
' Page_Load checks the login in session and the menu rights through objSecurity, then rebuilds or
' restores the screen state: entity columns, the dsFlds dataset, and the caption XML and schema.
' It writes that state back to storage and session at the end of each request. Every button
' handler exits at once when Page_Load has set blnStopEvents. ViewState keys such as
' "IsFromPostBack", "IsFromEvent" and "PreTBAction", and the session key "BtnTriggered", carry the
' message-page and parent/child flow across requests.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Web.UI.Page
Imports System.Math
Imports System.Diagnostics

Imports WELNONO.SAM
Imports WELNONO.SAM.OM
Imports WELNONOFRW.FRW
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTErrorHandler


Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_Add
    Inherits System.Web.UI.Page

    'Change On 5th APR 2009
    'Defect Sl NO. 104 VSS

    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    ''' <summary>
    ''' Runs before every button handler in the same request, so blnStopEvents is decided here.
    ''' Entity columns and the dataset must be loaded before FnRtnColValue is read, and stored again
    ''' before the request ends.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String, strlogin As String
        Dim ArrRetQrystr() As String
        Dim objret As Object
        Try
            ' Session.Timeout is in minutes, so it is multiplied by 60 and by 1000 to get the
            ' milliseconds for setTimeout. For example, 20 minutes gives 1,200,000 ms, so the
            ' browser calls FnSessionEnded when the server session would expire.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & _
                          Session.Timeout * 60 * 1000 & ")</script>"
            Page.RegisterStartupScript("SessionExp", strScript)
            'Check if session contains user name
            If Session.Item("evUsrId") = "" Then
                strlogin = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Page.RegisterStartupScript("Login", strlogin)
                ' Button handlers fire after Load in the same request, and this flag makes each of
                ' them return at once.
                blnStopEvents = True
            Else
                If Not IsPostBack Then
                    FnVerifyChildPage()
                    FnInitScrSessions()
                Else
                    ' Page fields are rebuilt on each request, so the child-page flag is read back
                    ' from ViewState on a postback.
                    IsChildPage = ViewState("IsChildPage")
                End If
                Session.Item("UNQID") = Session.SessionID
                'check if user is priviliged to view the menu else display the same
                ArrRetQrystr = objSecurity.FuncisMnuValid(Session.Item("UNQID"), Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString(), Session.Item("evBrId"), Session.Item("evJobRole"), StrErrMsg)
                ' "-1" is the success value. Any other first element is a failure, and its second
                ' element holds the message text.
                If ArrRetQrystr(0) <> "-1" Then
                    'Execute in case of Error in Validating this Screen
                    If ViewState("IsFromPostBack") = "True" Then
                        ' A repeated failure after the message page has already been shown
                        ' navigates up instead of showing the message again.
                        ProcBtnUp()
                        blnStopEvents = True
                        Exit Sub
                    Else
                        ViewState("IsFromPostBack") = "True"
                        'assign the error msg to label bsckd2kerrmsg so that can be used in fnshowmsgpage
                        StrRtnErrMsg = ArrRetQrystr(1)
                        FnShowMsgPage("PB", False)
                    End If
                    blnStopEvents = True
                    Exit Sub
                End If
                ' The screen type in session is used once: it is copied into ViewState and the
                ' hidden field, then blanked so a later request does not pick it up again.
                If (Session.Item("evScrType") <> Nothing) And (Trim(Session.Item("evScrType")) <> "") Then
                    ViewState("ScrType") = Trim(Session.Item("evScrType"))
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(ViewState("ScrType"))
                End If
                GetEntColFrmStorage()
                ProcRefreshSessions()
                'Begin Task Execution flow
                'Change On 5th APR 2009
                'Defect Sl NO. 104 VSS
                If ViewState("OMTaskGroup") <> Nothing Then
                    ' The task group is read from ViewState, so this runs on postbacks too
                    ' whenever a group was recorded earlier.
                    ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
                End If
                'End Task Execution flow
                If Not IsPostBack Then
                    BtnParent.Visible = False
                    BtnClose.Visible = False
                    ' An operation tag starting with "V" reuses the fields already in session
                    ' instead of building a fresh dataset and entity variables.
                    If (Left(FnRtnColValue("evOprtnTag"), 1) <> "V") Then
                        FnInitDataset()
                        'Initialise Entity Variables
                        procInitEntVar()
                    Else
                        GetDsfldsFrmSession()
                    End If
                    'Assign Entity variable values
                    ProcAsgnEntValues()

                    'Generate XML Schema and XML Caption
                    StrXmlCaption = FnXMLforCaption()
                    ' The caption XML is parsed so ProcAsgnValToCaptn can edit the nodes, then
                    ' serialized back. The result goes to objOMan and to ViewState.
                    Dim oDOM As New XmlDocument
                    oDOM.LoadXml(StrXmlCaption)
                    ProcAsgnValToCaptn(oDOM)
                    StrXmlCaption = oDOM.InnerXml
                    objOMan.ScrXmlCaption = StrXmlCaption
                    'assign to viewstate for restore during event executions
                    ViewState("StrXmlCaption") = StrXmlCaption
                    'Form the DOM document
                    StrDetXmlSchema = dsFlds.GetXmlSchema
                    ' The schema comes from the dsFlds built just above and is kept in ViewState,
                    ' so postbacks restore it rather than rebuilding it.
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    'assign to viewstate for restore during event executions
                    ViewState("StrDetXmlSchema") = StrDetXmlSchema
                    objAudTrl.FnCallFrmUIInsertAudit(Session.Item("UNQID"), "Screen", Session.Item("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                    FnFillcombo(CBOGLHeadIdCD, "SAM")

                    ' Makes the settlement id field post back as soon as its value changes.
                    TXTSetlmntId.AutoPostBack = True
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ProcViewPgOpenAction()
                    End If
                    ' "BtnTriggered" is a one-shot flag set by BtnParent_ServerClick or
                    ' btnHdnErrMsg_ServerClick. It is removed here before it is acted on, so it
                    ' takes effect only on the next first load.
                    If Not Session("BtnTriggered") Is Nothing Then
                        If Session("BtnTriggered") = "btnGetIt" Then
                            Session.Remove("BtnTriggered")
                            FnGetItAction()
                        ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                            Session.Remove("BtnTriggered")
                            Session.Remove("PrntIDs")
                            ' FnRetPageHdnVal(...,2) is the prefix for the parent's session keys.
                            ' The parent's saved toolbar action becomes the operation tag before
                            ' the task runs and the toolbar is replayed.
                            FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN"), False)
                            GetEntColFrmStorage()
                            GetDsfldsFrmSession()
                            Session("Dsflds") = Session.Item(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                            FnExecuteTask(False)
                            FnRetriveFromDs()
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True)
                            ' The dataset is taken from the temporary "Dsflds" key set above,
                            ' after FnToolbarActions has run. The key is then removed and the
                            ' fields are re-read from it.
                            dsFlds = Session("Dsflds")
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If
                    'Begin Page Initialization
                    If (Left(FnRtnColValue("evOprtnTag"), 1) <> "V") Then
                        ' A child page offers BtnParent and starts a fresh dataset. Otherwise
                        ' BtnClose is shown, and a "Z" or empty toolbar value runs the cancel
                        ' action.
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
                        'call page initialisation function
                        objret = FnPageInitFuncs()
                        ' Any value other than "-1" shows the message page for the current
                        ' operation letter. It also marks IsFromPostBack, so the next failure in
                        ' Page_Load takes the up path.
                        If objret <> "-1" Then
                            ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub
                        End If
                        'Transfers, values from dataset  to  entity variables
                        FnRetriveFromDs()
                        'Change On 5th APR 2009
                        'Defect Sl NO. 104 VSS
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                Else
                    ' On postback the caption and schema come back from ViewState into objOMan
                    ' instead of being rebuilt.
                    StrDetXmlSchema = ViewState("StrDetXmlSchema")
                    StrXmlCaption = ViewState("StrXmlCaption")
                    objOMan.ScrXmlCaption = StrXmlCaption
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    GetEntColFrmStorage()
                    GetDsfldsFrmSession()
                End If
                ' Writing the entity columns and dataset back last lets the next request see
                ' changes made during this load.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
            End If
        Catch ex As Exception
            ' Each handler in the page uses the same pattern: publish the exception, store the
            ' built message under "TTErrMsg", and redirect to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the event handlers. Parent-prefixed session keys read during the first load are
    ''' cleared here so they do not leak into later loads.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strTitle As String
        Dim strPrntQrystr As String
        Try
            strPrntQrystr = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                If Not Session(strPrntQrystr + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strPrntQrystr + "PrntTlBarAXN")
                End If
                If Not Session(strPrntQrystr + "CALLED") Is Nothing Then
                    Session.Remove(strPrntQrystr + "CALLED")
                End If
            End If
            ' FnExecuteTask(True) runs only when no "ExecuteTask" startup script is registered
            ' yet, so it is not registered twice in one response.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' The closing tag is built in pieces and appended to a call to fnOnProcessEnd, which
            ' is registered on every response.
            strTitle = "<script language=JavaScript>"
            strTitle += "fnOnProcessEnd();<"
            strTitle += "/script>"
            RegisterStartupScript("OnProcessEnd", strTitle)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Stops here when Page_Load has rejected the request; otherwise the trimmed toolbar
            ' code drives FnToolbarActions.
            If blnStopEvents Then Exit Sub
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    ''' <summary>
    ''' The stop check sits before Try, so a rejected request does nothing here.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub
        Dim objret As Object
        Dim sInitJavcriptFunction As String
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")

            ' "-1" means success. On failure, "True#btnHidden" is saved so
            ' btnHdnErrMsg_ServerClick can later split it and put focus back on this button.
            objret = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If objret <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                'Feb 6 2008
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                'Assign Session values from OM after backend execution, to entity
                FnAssgnSessValFrmOM()
                'Feb 6 2008
                If FnRtnColValue("evOMSplValue") <> "" Then
                    sInitJavcriptFunction = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", sInitJavcriptFunction)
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
            ' The hidden value "1" takes the "Z" path, moving both the current and previous
            ' toolbar values to "Z". Any other value runs the normal toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                'if it is child page and child page is close, then record is saved with parent cgkey.. instead of cgkey
                'so changing toolbtn to "Z" to track on to the Parent
                'code is executing in PAge_Load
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
            ' The flag is set after ProcBtnUp. Page_Load acts on it during the next non-postback
            ' load.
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
    ''' <summary>
    ''' Handles the answer from the message page. "Y" retries the previous action with override
    ''' allowed, and any other answer rolls back or navigates up.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        If blnStopEvents Then Exit Sub
        Dim strConfirm As String
        Dim StrArrConfirm() As String
        Try
            strConfirm = HdnErrMsgvalue.Value
            If strConfirm = "Y" Then
                ' blnAllowOverride is set before the toolbar action is replayed, with the
                ' operation tag put back to the saved previous action.
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            Else
                ' A failure recorded during page load navigates up. A child page also sets "BtnUp"
                ' so the parent restores itself on its next load.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    ViewState("IsFromPostBack") = "False"
                    Exit Sub
                End If
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into two parts, so Case 2 stores "True"
                    ' and focuses btnHidden. The check below then resets it to "False" and no
                    ' rollback runs. A value without "#" is kept as it is.
                    StrArrConfirm = ViewState("IsFromEvent").Split("#")
                    Select Case StrArrConfirm.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = StrArrConfirm(0)
                        Case 2
                            ViewState("IsFromEvent") = StrArrConfirm(0)
                            SetFocus(StrArrConfirm(1))
                    End Select
                End If
                If ViewState("IsFromEvent") <> "True" Then
                    ' After a "C" action whose message is of type "Process", a page with a child
                    ' keeps the current tag and makes "M" the action to restore.
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' Reloads the fields from the dataset, then resets the tag and the toolbar to
                    ' the previous action and marks the record modified before switching back.
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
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
