Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

#Region "Page Events"
    '--Checks the user and the menu right, then shows the record the Add page stored in session
    '--(view mode) or starts an empty screen
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim StrScript As String
            Dim arrMnuAction() As String
            Dim DOM As System.Xml.XmlDocument
            Dim ResultValue As Object

            ' Session.Timeout is in minutes, so the client timer gets milliseconds: a 20 minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000 ms before FnSessionEnded runs in the
            ' browser.
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", StrScript)

            'No user on this session: back to the login page
            If Session("evUsrId") = "" Then
                ' The move to the login page is done by client script, so the server request still
                ' runs to its end; every button handler tests blnStopEvents first, so none of them
                ' acts on this request.
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrScript)
                blnStopEvents = True
                Exit Sub
            End If
            ' Page fields are reset on every request, so IsChildPage is worked out once on the
            ' first load and read back from ViewState on each postback.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            ' The session id is the unique id passed to the security check and to every audit call
            ' of this page.
            Session("UNQID") = Session.SessionID
            ' Part 1 of the pipe-delimited hidden value is the menu id. A first element of "-1"
            ' means the menu right is granted; any other value means refused, and element 1 then
            ' holds the message XML that FnShowMsgPage loads.
            arrMnuAction = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If Not arrMnuAction(0) = "-1" Then
                'The first refusal shows the message, a later one goes up a level
                If ViewState("IsFromPostBack") = "True" Then ProcBtnUp() : blnStopEvents = True : Exit Sub
                ' btnHdnErrMsg_ServerClick reads this flag when the refusal message is answered
                ' and goes up a level instead of restoring the toolbar.
                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMnuAction(1)
                ' "PB" is one of the actions that gets a single ok button in FnShowMsgPage when
                ' the message has no MSGBOXSET.
                FnShowMsgPage("PB", False)
                blnStopEvents = True
                Exit Sub
            End If

            ' evScrType is one-shot: FnGetIt sets it to "EV" before opening another screen. It is
            ' copied to ViewState and the hidden field, then blanked so no later page picks it up.
            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' The entity collection must be loaded before FnRtnColValue reads evOprtnTag below;
            ' while ColnEntVar is Nothing that call returns "", which would take the non-view
            ' branch.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not Page.IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                'In view mode the dataset stored by the Add page is shown, else a new one is built
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                ' Runs in both branches, after either the new dataset or the one from session is
                ' in place.
                ProcAsgnEntValues()

                'Caption and schema are kept in ViewState for the postbacks
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is filled once on the first load and kept in ViewState;
                ' postbacks reload it from there instead of building it again.
                DOM = New System.Xml.XmlDocument
                DOM.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(DOM)
                StrXmlCaption = DOM.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken from dsFlds as it stands after the branch above, so it
                ' describes either the new dataset or the stored one.
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                ' Only the first load writes the "PageLoad" audit row; postbacks write none here.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOCallerType, "CT")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                'Get It, or back from a child page: replay the action kept in session
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered") : Session.Remove("PrntIDs")
                        ' The key is prefixed with the screen id (part 2 of the hidden value);
                        ' FnGetIt stores the Get It mode under it, and Page_PreRender removes it
                        ' after the first load.
                        Dim StrActTag As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' Leaving here also skips storing the entity collection and dataset at the
                        ' end of this method.
                        If StrActTag = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", StrActTag, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The stored dataset is parked in Session("Dsflds") while the task and the
                        ' toolbar action run, then put back into dsFlds and the key removed, so
                        ' the screen is filled again from the stored values.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = StrActTag
                        ' True marks the call as a replay, so the toolbar action does not repeat
                        ' work kept for the first click, such as the audit row.
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page gets the Parent button and a fresh dataset filled from session
                    ' variables; a top-level page gets Close, and an idle toolbar state ("Z" or
                    ' empty) is reset through the cancel action.
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If
                    ' FnPageInitFuncs returns "-1" on success; any other result shows the message
                    ' with the first letter of the operation tag as its action, and IsFromPostBack
                    ' makes the answer go up a level.
                    ResultValue = FnPageInitFuncs()
                    If Not ResultValue = "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The current toolbar action is put in front of the existing value with "#":
                    ' "Z" and "X" give "Z#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' The task group found at load is kept as the default one for later requests.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' On a postback caption and schema come back from ViewState, then the entity
                ' collection and dataset from session.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            'Entity variables and dataset are kept for the next request
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ' Each handler of this page follows the same path: publish the exception, keep a
            ' readable message in session, and move to the shared error page.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '--Drops the one-shot session keys of the first load and registers the task scripts
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim StrScript As String
        Dim PageId As String
        Try
            ' Part 2 of the pipe-delimited hidden value is the screen id used as the prefix of the
            ' per-screen session keys.
            PageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                ' These one-shot keys are read by Page_Load on the first load only; removing them
                ' here keeps a later load from replaying the same action.
                If Not (Session(PageId & "PrntTlBarAXN") Is Nothing) Then Session.Remove(PageId & "PrntTlBarAXN")
                If Not (Session(PageId & "CALLED") Is Nothing) Then Session.Remove(PageId & "CALLED")
            End If

            ' FnExecuteTask(True) runs only if no "ExecuteTask" script was registered earlier in
            ' this request, so the task script is registered once.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)

            ' The current task group registers its start script on each request that has one in
            ' ViewState.
            If Not ViewState("OMTaskGroup") = Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

            StrScript = "<script language=JavaScript>"
            ' The pieces join to a script calling fnOnProcessEnd, registered on every request that
            ' reaches this point.
            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Everything this page needs on the next request is already in Session or ViewState, so all
    ''' fields are released here.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
            objErr = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            strlang = Nothing
            dsXML = Nothing
            StrErrMsg = Nothing
            blnAllowOverride = Nothing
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Event Button Section"
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' ToolTxt carries the toolbar letter chosen in the browser; False marks a first click
            ' rather than a replay after a message.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '--Control event round trip to the OM
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        ' The flag is tested before the Try block, so a refused request leaves at once.
        If blnStopEvents Then Exit Sub
        Dim StrEvVarFnRes As Object
        Dim StrScript As String
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' "-1" means the control event ran in the OM. Any other result shows the message and
            ' keeps "True#btnHidden" in IsFromEvent, so btnHdnErrMsg_ServerClick later splits it
            ' and puts the focus back on btnHidden.
            StrEvVarFnRes = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If Not StrEvVarFnRes = "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' evOMSplValue holds a script produced by the OM call; it is registered only when not
            ' empty.
            If Not FnRtnColValue("evOMSplValue") = "" Then
                StrScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrScript)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            'A "1" means the message was dismissed: the toolbar goes back to "Z"
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z" : PrevToolTxt.Value = "Z" : FnChangeToPreTBAction()
            Else
                ' Get Draft ("G"), History ("H") and Get Unauthorised ("U") go to
                ' FnGHUToolBarAction, which reads ToolTxt itself.
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' BtnTriggered is set after ProcBtnUp so that the first load of the page reached next
            ' replays the parent's toolbar action from session.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' FnGetIt reads the typed value from the posted form and either refocuses the box or
            ' opens the matched screen.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '--Answer of a message box: override and replay, go up after a refused load, or go back to
    '--the toolbar state from before the message
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' StrFlag becomes True only when a "Process" message after the "C" action is answered
            ' "N"; it then cancels instead of restoring the previous action.
            Dim StrFlag As Boolean = False
            Dim StrErrVal As String = HdnErrMsgvalue.Value
            ' A "Y" answer to a business-rule exception sets blnAllowOverride, restores the
            ' operation tag kept in PreTBAction and replays the toolbar action with True, so the
            ' same action runs again with the override.
            If StrErrVal = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                ' Only a child page sets BtnTriggered, because only there is a parent whose load
                ' replays the toolbar action.
                If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                ViewState("IsFromPostBack") = "False"
                Dim strPageTB As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(strPageTB & "EntColl") = Nothing
                Session(strPageTB & "Dsflds") = Nothing
                Exit Sub
            ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                ' "True#btnHidden" splits into two parts: IsFromEvent becomes "True" and the focus
                ' goes to btnHidden; a value without "#" gives one part and is kept as it is.
                Dim StrFn() As String = ViewState("IsFromEvent").Split("#")
                Select Case StrFn.Length
                    Case 0
                        ViewState("IsFromEvent") = "False"
                    Case 1
                        ViewState("IsFromEvent") = StrFn(0)
                    Case 2
                        ViewState("IsFromEvent") = StrFn(0)
                        SetFocus(StrFn(1))
                End Select
            End If

            ' An event message skips the toolbar restore and only resets the flag to "False".
            If Not ViewState("IsFromEvent") = "True" Then
                If ToolTxt.Value = "C" Then
                    ' For a "Process" message after "C", "N" cancels; on a page with child pages,
                    ' other answers keep the operation tag in OprtnTagTemp and move the toolbar to
                    ' "M".
                    If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If StrErrVal = "N" Then
                            StrFlag = True
                        ElseIf blnHasChildPage Then
                            ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                            ViewState("PreTBAction") = "M"
                        End If
                    End If
                End If

                FnRetriveFromDs()
                If StrFlag Then
                    ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                    ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    FnToolbarActions(ViewState("PreTBAction"), True)
                End If
                ' Whichever branch ran, the operation tag and the toolbar value are set to
                ' PreTBAction before the toolbar is redrawn in that state.
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                ToolTxt.Value = ViewState("PreTBAction")
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

End Class
End Namespace
