Namespace WELNONO
Partial Public Class UL_BranchEntity_Add
    Inherits System.Web.UI.Page

#Region "Page Events"

    ''' <summary>
    ''' Sets up the page components; any failure goes to the error page.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' InitializeComponent runs during Init, before Load and before any postback event. On
        ' failure the exception is published, its message is stored in Session("TTErrMsg") using
        ' strlang, and the browser is sent to the error page. Every handler in this file ends with
        ' the same three steps.
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the user and the menu right on every request. The first load builds the dataset (or
    ''' takes the one kept in session in view mode), the captions and the lists, and replays a Get
    ''' It or a return from a child page; postbacks restore the schema and the stored state.
    ''' </summary>
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim StrScript As String
        Dim ArrValidate() As String
        Dim XDoc As System.Xml.XmlDocument
        Dim RetVal As Object
        Dim StrPrntTlBarAXN As String
        Try
            ' Session.Timeout is in minutes, and the client timer needs milliseconds. For example,
            ' a 20-minute session gives 20 * 60 * 1000 = 1200000, after which FnSessionEnded runs
            ' in the browser. This is registered before the login check, so every rendered page
            ' carries it.
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", StrScript)

            'No user on this session: back to the login page
            If Session("evUsrId") = "" Then
                ' A missing session key also takes this branch, because VB compares Nothing as
                ' equal to an empty string. FnLinkUp receives the login page path.
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrScript)
                ' In ASP.NET, postback click events are raised after Load. Each handler below
                ' tests blnStopEvents first, so none of them runs for this request.
                blnStopEvents = True
                Exit Sub
            End If

            If Not IsPostBack Then
                ' Only the first load verifies the child-page state and sets up screen sessions.
                ' Postbacks instead read IsChildPage back from ViewState, so it must have been
                ' stored there on an earlier request.
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            Session("UNQID") = Session.SessionID
            ' The menu check runs on every request, postback or not. It takes the page id from
            ' part 1 of HdnPageQryStrVal, and the date in Global_asax.DateFormat followed by two
            ' spaces and the time of day. It also takes the branch and job role from session.
            ' ArrValidate(0) = "-1" means the check passed; otherwise ArrValidate(1) holds the
            ' message shown.
            ArrValidate = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If ArrValidate(0) <> "-1" Then
                'The first refusal shows the message, a later one goes up a level
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ' IsFromPostBack = "True" marks that a refusal message is showing.
                    ' btnHdnErrMsg_ServerClick reads it when the message is answered and then goes
                    ' up a level.
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = ArrValidate(1)
                    FnShowMsgPage("PB", False)
                End If
                blnStopEvents = True
                Exit Sub
            End If

            ' The screen type moves from session into ViewState, and the session value is blanked.
            ' This page takes it once and then keeps it across its postbacks, and HdnScrType gives
            ' the same trimmed value to the client.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()

            If Not IsPostBack Then
                If Not IsChildPage Then
                    ' The non-view branch further down shows BtnParent again for a child page, or
                    ' BtnClose otherwise.
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                'In view mode the dataset kept in session is shown, else a new one is built
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()

                'Caption and schema are kept in ViewState for the postbacks
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is loaded into a document so ProcAsgnValToCaptn can edit it. It
                ' is then read back through InnerXml, and objOMan and ViewState receive the edited
                ' text.
                XDoc = New System.Xml.XmlDocument
                XDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(XDoc)
                StrXmlCaption = XDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is taken after the dataset has been built or restored, so it
                ' describes the tables FnInitDataset made. Postbacks reuse it from ViewState
                ' instead of building the dataset again.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' One audit row is written per first load, with the action "PageLoad" and only the
                ' date in Global_asax.DateFormat.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                'Each list takes the items of the column it fills
                FnFillcombo(CBOBrType, "BRTYPE")
                ' These fills run before any later FnRetriveFromDs on this load. FnSelectListValue
                ' can only pick an item that is already in the list.
                FnFillcombo(CBOCategory, "CATEGORY")
                FnFillcombo(CBOGrade, "GRADE")
                FnFillcombo(CBOTBAType, "TBATYPE")
                FnFillcombo(CBOIsParent, "ISPARENT")
                FnFillcombo(CBOLowLevel, "LOWLEVEL")
                FnFillcombo(CBOBrLCy, "BRLCY")
                FnFillcombo(CBOStatFlg, "STATFLG")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                'Get It, or back from a child page: replay the action kept in session
                If Not Session("BtnTriggered") Is Nothing Then
                    ' The key is removed before the action runs, so each replay happens once. A
                    ' value other than these three stays in session.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action is read from the session key formed by part
                        ' 2 of HdnPageQryStrVal plus "PrntTlBarAXN". When it is empty, the method
                        ' returns here, before the non-view set-up and the storage calls at its
                        ' end. Page_PreRender removes this key on first loads.
                        StrPrntTlBarAXN = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If StrPrntTlBarAXN = "" Then Exit Sub
                        ' The steps run in this order. The operation tag is set, entity values and
                        ' the dataset are reloaded, and the screen-keyed dataset is copied into
                        ' Session("Dsflds"). The toolbar action is then replayed. Finally dsFlds
                        ' is replaced by that copy and the form is refilled, so the fields show
                        ' the saved dataset rather than what the replay left.
                        FnChangeColValues("evOprtnTag", StrPrntTlBarAXN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = StrPrntTlBarAXN
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' With no action, or "Z", in ToolTxt, a top-level page runs
                        ' ProcCancelAction before its init functions.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    ' FnPageInitFuncs returns "-1" on success. Any other value marks
                    ' IsFromPostBack as a refused menu check does, shows the message for the first
                    ' letter of the operation tag, and ends the load.
                    RetVal = FnPageInitFuncs()
                    If RetVal <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' For example, ToolTxt "Z" and HdnDynTlBrChange "X" give "Z#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' The task group in force after the first fill is kept as the default for
                    ' later requests.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' Postbacks restore the caption and schema from ViewState, then the entity values
                ' and dataset from storage. Nothing is rebuilt.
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
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Drops the one-shot session keys of the first load and registers the task scripts.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim StrScript As String
        Dim StrScrId As String
        Try
            ' Part 2 of HdnPageQryStrVal is the prefix of the screen-keyed session entries.
            StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' On a first load, the one-shot keys PrntTlBarAXN and CALLED are dropped after
            ' Page_Load has read them, so a later first load of this screen does not replay them.
            If Not IsPostBack Then
                If Not Session(StrScrId & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(StrScrId & "PrntTlBarAXN")
                End If
                If Not Session(StrScrId & "CALLED") Is Nothing Then
                    Session.Remove(StrScrId & "CALLED")
                End If
            End If
            ' FnExecuteTask(True) runs only when nothing registered the ExecuteTask startup script
            ' earlier in the request. The replay path in Page_Load calls it with False.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' A stored OM task group is registered again on every render, including after each
            ' postback.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If
            StrScript = "<script language=JavaScript>"
            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Fields are released at the end of each request. Anything needed later must already
            ' be in session or ViewState, as saved during Load. Setting a Boolean such as
            ' IsChildPage to Nothing makes it False.
            ActionTag = Nothing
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

#Region "Button Events"

    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Load runs before this click event, so a missing login or refused check set in
            ' Page_Load stops the toolbar action here.
            If blnStopEvents Then Exit Sub
            ' The trimmed toolbar code is passed with False, unlike the replays in Page_Load and
            ' btnHdnErrMsg_ServerClick, which pass True.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Control event round trip to the OM; a failure shows the message and keeps the OM task group.
    ''' </summary>
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub
        Dim RetVal As Object
        Try
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' FnUIEventRtnFuncs returns "-1" on success. On failure, IsFromEvent becomes
            ' "True#btnHidden". When the message is answered, btnHdnErrMsg_ServerClick splits that
            ' value, sets focus on btnHidden and leaves the form as it is.
            RetVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If RetVal <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                ' After a failure, the task group is read back from dsFlds and the form is not
                ' refilled.
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            ' On success, the form is refilled from the dataset the event produced, and session
            ' values are then taken from the OM.
            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' Any evOMSplValue text is registered as a startup script under the key "btnHidden".
            If FnRtnColValue("evOMSplValue") <> "" Then
                RegisterStartupScript("btnHidden", FnRtnColValue("evOMSplValue"))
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
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                ' Any other answer passes the trimmed toolbar code to FnGHUToolBarAction with
                ' False.
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnUp()
            ' The key is set after ProcBtnUp. A first load that finds "BtnParent", as Page_Load
            ' does, replays the stored parent toolbar action.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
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
            ' Page_Load's first-load path has a matching replay for a "btnGetIt" key in session,
            ' which calls FnGetItAction.
            FnGetIt()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' The address edited in the address box travels in Hdnxml; it is kept with the record in
    ''' SAM_tAddDetl.ADDRESS.
    ''' </summary>
    Private Sub ADDADDRESS_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ADDADDRESS.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            If dsFlds.Tables("SAM_tAddDetl").Rows.Count <= 0 Then
                dsFlds.Tables("SAM_tAddDetl").Rows.Add(dsFlds.Tables("SAM_tAddDetl").NewRow())
            End If
            dsFlds.Tables("SAM_tAddDetl").Rows(0).Item("ADDRESS") = Hdnxml.Value.ToString
            ' Page_Load saved the dataset before this click event ran, so it is saved again to
            ' keep the new address.
            AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Answer of a message box: "Y" to a BRExceptions warning replays the action with override;
    ''' after a refused load the page goes up; otherwise the toolbar returns to the action from
    ''' before the message ("N" to a Confirm process message cancels the record).
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        If blnStopEvents Then Exit Sub
        Dim blnIsCancel As Boolean = False
        Dim StrHdnVal As String
        Dim StrScrId As String
        Dim StrFromEvent() As String
        Try
            StrHdnVal = HdnErrMsgvalue.Value
            ' Both the message text and the type are upper-cased, so the type match ignores case.
            ' A "Y" to a BRExceptions message sets blnAllowOverride and then replays the toolbar
            ' action under the tag held in PreTBAction.
            If StrHdnVal = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                ' HdnErrMsgvalue is emptied so the same answer is not read again.
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ' IsFromPostBack was set when the load was refused. Going up clears it and empties
                ' the screen-keyed EntColl and Dsflds entries, so the next open of this screen
                ' starts without them. A child page also leaves "BtnUp" for the first load that
                ' follows.
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                StrScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(StrScrId & "EntColl") = Nothing
                Session(StrScrId & "Dsflds") = Nothing
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into two parts, so IsFromEvent becomes
                    ' "True" and focus goes to btnHidden. The test below then only resets
                    ' IsFromEvent to "False". A value without "#", such as "False", keeps its
                    ' single part.
                    StrFromEvent = ViewState("IsFromEvent").Split("#")
                    Select Case StrFromEvent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = StrFromEvent(0)
                        Case 2
                            ViewState("IsFromEvent") = StrFromEvent(0)
                            SetFocus(StrFromEvent(1))
                    End Select
                End If

                ' A missing IsFromEvent also counts as not "True" here.
                If ViewState("IsFromEvent") <> "True" Then
                    ' For toolbar "C" with a Process message, "N" cancels the record. Any other
                    ' answer on a page with a child page saves the current operation tag and sets
                    ' the next action to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If StrHdnVal = "N" Then
                                blnIsCancel = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' The form is refilled from dsFlds before the toolbar state changes.
                    FnRetriveFromDs()
                    If blnIsCancel Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' The operation tag and ToolTxt both end at PreTBAction. That is "Z" after a
                    ' cancel or the view case, "M" after the child-page case, and otherwise the
                    ' action from before the message.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ViewState("IsFromEvent") = "False"
                End If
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
