Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

#Region "Page Events"

    '***************************************************************************
    '   Event Name      :   Page_Init
    '   Inputs          :   sender, e
    '   Description     :   Sets up the page components; a failure goes to the error page
    '****************************************************************************
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' Any exception from InitializeComponent is published through the framework's
        ' ExceptionManager, and then the browser is sent to the shared error page; the redirect
        ' ends the request, so the page is never processed further with half-built components.
        Try
            InitializeComponent()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            ' The message combines the Err number and description with the caught exception and
            ' the current language in strlang. It is kept under Session("TTErrMsg") because the
            ' redirect starts a new request, and page fields do not survive into it.
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    '***************************************************************************
    '   Event Name      :   Page_Load
    '   Inputs          :   sender, e
    '   Description     :   Checks the user and the menu right, then shows the record that the
    '                       Add page stored in session (view mode) or starts an empty screen
    '****************************************************************************
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    ''' <summary>
    ''' Every request follows the same order: session-expiry script, login check, menu-right check,
    ''' then either first-load setup or the restore of ViewState and session state, and finally
    ''' storing the entity collection and dataset again. An early Exit Sub skips that final storing.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strScript As String
        Dim ArrRetQrystr() As String
        Dim objRet As Object
        Dim oDOM As System.Xml.XmlDocument
        Dim strPrntTlBarAXN As String
        Try
            ' The delay is in milliseconds, taken from the session timeout in minutes. For
            ' example, a 20-minute timeout gives 20 × 60 × 1000 = 1,200,000, so FnSessionEnded
            ' runs in the browser when the server session would have expired.
            strScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strScript)
            'An empty user id sends the browser to the login page
            If Session("evUsrId") = "" Then
                ' FnLinkUp runs in the browser after the page renders, so the move to the login
                ' page is client-side and the server must still stop the rest of the request
                ' itself.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strScript)
                ' Each click handler in the Events file returns at once while this flag is set,
                ' because the page state they need was never loaded in this request.
                blnStopEvents = True
                Exit Sub
            End If

            ' Child-page detection and screen session setup run only on the first request.
            ' Afterwards the result comes back from ViewState, where CBool turns a missing entry
            ' into False.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            ' The session id serves as the unique key passed to the menu check and to the audit
            ' trail below.
            Session("UNQID") = Session.SessionID
            'check if user is priviliged to view the menu
            ArrRetQrystr = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' A first element other than "-1" means the menu check failed, and the second element
            ' holds the message. On the first failure the message page is shown with "PB" and
            ' IsFromPostBack is set; once that flag is "True", a later load goes straight up to
            ' the parent menu through ProcBtnUp. Both paths stop the handlers.
            If ArrRetQrystr(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = ArrRetQrystr(1)
                    FnShowMsgPage("PB", False)
                End If
                blnStopEvents = True
                Exit Sub
            End If

            ' A screen type handed over in session is taken only once: it moves into ViewState and
            ' the hidden field, and the session value is blanked so the next screen opened does
            ' not inherit it.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            ' The stored entity collection is reloaded on every request, first load and postback
            ' alike, before the operation tag is tested below.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            ' While an OM task group is kept in ViewState, it is registered again on each load;
            ' Page_PreRender makes the same call later in the request.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            ' On the first request, the dataset is built or restored, the caption XML and schema
            ' are prepared and the combo is filled; then the view, replay and initialization steps
            ' are applied in that order.
            If Not IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                'In view mode the dataset stored by the Add page is shown, else a new one is built
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ' Runs for both the new and the restored dataset, so dsFlds must already exist at
                ' this point.
                ProcAsgnEntValues()

                'Generate XML Schema and XML Caption; both are kept in ViewState for the postbacks
                StrXmlCaption = FnXMLforCaption()
                ' The caption XML is parsed into a DOM so that ProcAsgnValToCaptn can edit it in
                ' place; InnerXml then turns the edited DOM back into the string that is stored.
                oDOM = New System.Xml.XmlDocument
                oDOM.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(oDOM)
                StrXmlCaption = oDOM.InnerXml
                ' Caption and schema go both to the object manager and to ViewState; postbacks
                ' restore them from ViewState instead of rebuilding them.
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is read from dsFlds, so the dataset has to be built or loaded from
                ' session before this line; its root element is the DataSetName "DETAIL".
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' One audit entry is written per first load, tagged "PageLoad"; postbacks add none
                ' here.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                ' The combo must hold its items before any later step calls FnRetriveFromDs. That
                ' function selects the stored GLHeadIdCD with FindByValue and leaves nothing
                ' selected when the value is not among the items.
                FnFillcombo(CBOGLHeadIdCD, "SAM")

                ' In view mode the open action runs after the combo is filled and before any
                ' replayed action.
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                'Get It, or back from a child page: replay the action kept in session
                If Not Session("BtnTriggered") Is Nothing Then
                    ' Each flag is removed before its action runs, so the action is replayed only
                    ' once.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The action to replay is keyed by the second hidden query field (the
                        ' screen id) plus "PrntTlBarAXN". When it is empty, the load ends here and
                        ' the storing at the end of Page_Load does not run.
                        strPrntTlBarAXN = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If strPrntTlBarAXN = "" Then Exit Sub
                        ' Example: a stored action "M" becomes the operation tag, the entity
                        ' collection and dataset are reloaded, and this screen's saved dataset is
                        ' placed under the shared Session("Dsflds") key before the task runs.
                        FnChangeColValues("evOprtnTag", strPrntTlBarAXN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ' ToolTxt takes the replayed action before FnToolbarActions is called with
                        ' True, as on the other replay paths.
                        ToolTxt.Value = strPrntTlBarAXN
                        FnToolbarActions(ToolTxt.Value, True)
                        ' After the toolbar actions, dsFlds is replaced by the copy held in
                        ' Session("Dsflds"), the key is removed, and the form is refilled from
                        ' that copy.
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()
                    End If
                End If

                'Begin Page Initialization
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ' A child page starts from a new dataset and takes its values through
                    ' FnRetSessionVar. A top-level page shows Close and, when the toolbar holds
                    ' "Z" or nothing, starts in the cancelled state.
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
                    ' FnPageInitFuncs returns "-1" on success. Any other value shows the message
                    ' page under the first letter of the operation tag and sets IsFromPostBack, so
                    ' acknowledging the message goes up through ProcBtnUp in
                    ' btnHdnErrMsg_ServerClick.
                    objRet = FnPageInitFuncs()
                    If objRet <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The current toolbar action is prefixed with "#" as separator; for example,
                    ' ToolTxt "Z" and a hidden value "X" give "Z#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' The task group in force after initialization is remembered as the default.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' On a postback, schema and caption come back from ViewState, where the first
                ' request wrote them. The object manager receives them again because page fields
                ' start empty on each request.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            'Entity variables and dataset are kept for the next request
            AsgnEntColintoStorage()
            ' Reached only when Page_Load runs to its end; the early exits above leave the stored
            ' values as they were.
            AsgnDsfldsintoSession()
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Dataset Initialise"

    ''' <summary>
    ''' Builds the empty DETAIL dataset, one DBNull row per table. The tables are those of the Add
    ''' page (the same object manager reads them); TBLCONTROLDEF also carries URL, DynTlBrChange and
    ''' DisableAll, which this page clears, prints from and restores.
    ''' </summary>
    Public Function FnInitDataset()
        Try
            Dim dRow As DataRow

            ' A new dataset replaces any previous one; its DataSetName "DETAIL" becomes the root
            ' element name of the dataset's XML and schema.
            dsFlds = New DataSet
            dsFlds.DataSetName = "DETAIL"

            '''###Table - 0###
            dsFlds.Tables.Add("SAM_tBusnsOprtnMst")
            ' The row is added before the columns, and each column added afterwards gives that row
            ' DBNull. Every table therefore ends with exactly one all-DBNull row, which
            ' FnAssignToDataset and FnRetriveFromDs address as row 0.
            dRow = dsFlds.Tables("SAM_tBusnsOprtnMst").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnMst").Rows.Add(dRow)
            With dsFlds.Tables("SAM_tBusnsOprtnMst").Columns
                .Add("OprtnId", Type.GetType("System.String"))
                .Add("DPrdID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("OprtnName", Type.GetType("System.String"))
                .Add("DOprtnTypeID", Type.GetType("System.String"))
                .Add("OprtnTypeID", Type.GetType("System.String"))
                .Add("OprtnType", Type.GetType("System.String"))
            End With

            '''###Table - 1###
            dsFlds.Tables.Add("TBLCONTROL")
            dRow = dsFlds.Tables("TBLCONTROL").NewRow()
            dsFlds.Tables("TBLCONTROL").Rows.Add(dRow)
            With dsFlds.Tables("TBLCONTROL").Columns
                .Add("OperationDetails_GrdXml", Type.GetType("System.String"))
                .Add("OperationDetails_TotXml", Type.GetType("System.String"))
                .Add("OperationDetails_DelRows", Type.GetType("System.String"))
                ' The two GridRecCnt columns are the only Int32 columns; FnRetriveFromDs reads
                ' them back with the type name "Int32" and every other column with "String".
                .Add("OperationDetails_GridRecCnt", Type.GetType("System.Int32"))
                ' OptnID also names a column of SAM_tBusnsOprtnDetls: here it holds the hidden
                ' HDNOptnID, there the visible VLBOptnID.
                .Add("OptnID", Type.GetType("System.String"))
                .Add("SettlementDetails_GrdXml", Type.GetType("System.String"))
                .Add("SettlementDetails_TotXml", Type.GetType("System.String"))
                .Add("SettlementDetails_DelRows", Type.GetType("System.String"))
                .Add("SettlementDetails_GridRecCnt", Type.GetType("System.Int32"))
                .Add("SetlmntID", Type.GetType("System.String"))
                .Add("BrId", Type.GetType("System.String"))
            End With

            '''###Table - 2###
            dsFlds.Tables.Add("SAM_tBusnsOprtnDetls")
            dRow = dsFlds.Tables("SAM_tBusnsOprtnDetls").NewRow()
            dsFlds.Tables("SAM_tBusnsOprtnDetls").Rows.Add(dRow)
            With dsFlds.Tables("SAM_tBusnsOprtnDetls").Columns
                .Add("OptnID", Type.GetType("System.String"))
                .Add("GLHeadId", Type.GetType("System.String"))
                .Add("GLHeadName", Type.GetType("System.String"))
                .Add("GLHeadIdCD", Type.GetType("System.String"))
                .Add("SeqNo", Type.GetType("System.String"))
                .Add("OptnTypeId", Type.GetType("System.String"))
                .Add("OptnType", Type.GetType("System.String"))
                .Add("WaiveAllowed", Type.GetType("System.String"))
                .Add("Default", Type.GetType("System.String"))
                .Add("MainHead", Type.GetType("System.String"))
            End With

            '''###Table - 3###
            dsFlds.Tables.Add("SAM_tBusnsSetlmntOptns")
            dRow = dsFlds.Tables("SAM_tBusnsSetlmntOptns").NewRow()
            dsFlds.Tables("SAM_tBusnsSetlmntOptns").Rows.Add(dRow)
            With dsFlds.Tables("SAM_tBusnsSetlmntOptns").Columns
                .Add("SetlmntId", Type.GetType("System.String"))
                .Add("SetlmntName", Type.GetType("System.String"))
                .Add("SNo", Type.GetType("System.String"))
                ' These columns carry the table name as suffix so they do not share names with
                ' GLHeadId, GLHeadIdCD, WaiveAllowed and Default of SAM_tBusnsOprtnDetls; the form
                ' controls carry the same suffix.
                .Add("GLHeadId_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("GLHeadIdCD_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("GLHeadGrp", Type.GetType("System.String"))
                .Add("IDHId", Type.GetType("System.String"))
                .Add("VchType", Type.GetType("System.String"))
                .Add("WaiveAllowed_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("Default_SAM_tBusnsSetlmntOptns", Type.GetType("System.String"))
                .Add("HOApprvYN", Type.GetType("System.String"))
            End With

            '''###Table - 4###
            dsFlds.Tables.Add("TBLCONTROLDEF")
            dRow = dsFlds.Tables("TBLCONTROLDEF").NewRow()
            dsFlds.Tables("TBLCONTROLDEF").Rows.Add(dRow)
            With dsFlds.Tables("TBLCONTROLDEF").Columns
                ' One string column per hidden field: HDU_PK_ID, URL, DynTlBrChange and DisableAll
                ' map to HDN_HDU_PK_ID, HDN_URL, HdnDynTlBrChange and HDNDisableAll.
                .Add("HDU_PK_ID", Type.GetType("System.String"))
                .Add("URL", Type.GetType("System.String"))
                .Add("DynTlBrChange", Type.GetType("System.String"))
                .Add("DisableAll", Type.GetType("System.String"))
            End With

            '''###Table - 5###
            dsFlds.Tables.Add("TBLOMTASK")
            dRow = dsFlds.Tables("TBLOMTASK").NewRow()
            dsFlds.Tables("TBLOMTASK").Rows.Add(dRow)
            ' This table is never filled from controls: FnAssignToDataset hands it to
            ' ProcClearOMTaskDS, and FnRetriveFromDs hands it to FnGetOMTaskGroup.
            With dsFlds.Tables("TBLOMTASK").Columns
                .Add("CTLID", Type.GetType("System.String"))
                .Add("ENABLE", Type.GetType("System.String"))
                .Add("VISIBLE", Type.GetType("System.String"))
                .Add("READONLY", Type.GetType("System.String"))
                .Add("ROWHIDE", Type.GetType("System.String"))
                .Add("CLEARCTL", Type.GetType("System.String"))
                .Add("FOCUSTOCTRL", Type.GetType("System.String"))
            End With
        Catch
            ' The rethrow keeps the original stack, and the caller's own handler publishes the
            ' error and redirects.
            Throw
        End Try
    End Function

#End Region

#Region "Form Level Changes"

    ''' <summary>
    ''' Copies the form into row 0 of each table of dsFlds; an empty table first gets a blank row.
    ''' </summary>
    Function FnAssignToDataset()
        ' Mirror of FnRetriveFromDs: each control written here is read back there, so adding a
        ' field means changing FnInitDataset, this function and FnRetriveFromDs together.
        Try
            With dsFlds
                ' Guard for a dataset restored without rows: a blank row is added so that Rows(0)
                ' exists.
                If .Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsOprtnMst").Rows.Add(.Tables("SAM_tBusnsOprtnMst").NewRow())
                End If
                With .Tables("SAM_tBusnsOprtnMst").Rows(0)
                    ' Text values are stored as they are, so an empty text box gives an empty
                    ' string rather than DBNull.
                    .Item("OprtnId") = TXTOprtnId.Text.ToString
                    .Item("DPrdID") = DVLBPrdID.Text.ToString
                    .Item("PrdID") = VLBPrdID.Text.ToString
                    .Item("OprtnName") = VLBOprtnName.Text.ToString
                    ' DOprtnTypeID and OprtnType both receive the label text, but FnRetriveFromDs
                    ' restores the label from OprtnType only.
                    .Item("DOprtnTypeID") = DVLBOprtnTypeID.Text.ToString
                    .Item("OprtnTypeID") = VLBOprtnTypeID.Text.ToString
                    'saved in table for label fetching
                    .Item("OprtnType") = DVLBOprtnTypeID.Text.ToString
                End With

                If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                    .Tables("TBLCONTROL").Rows.Add(.Tables("TBLCONTROL").NewRow())
                End If
                With .Tables("TBLCONTROL").Rows(0)
                    ' Each grid's state is saved as XML strings for its rows and totals, plus its
                    ' deleted rows and its record count.
                    .Item("OperationDetails_GrdXml") = GRDOperationDetails.GetGridXml
                    .Item("OperationDetails_TotXml") = GRDOperationDetails.GetTotXml
                    .Item("OperationDetails_DelRows") = GRDOperationDetails.GetDelRows
                    .Item("OperationDetails_GridRecCnt") = GRDOperationDetails.GetRecCnt
                    .Item("OptnID") = HDNOptnID.Value.ToString
                    .Item("SettlementDetails_GrdXml") = GRDSettlementDetails.GetGridXml
                    .Item("SettlementDetails_TotXml") = GRDSettlementDetails.GetTotXml
                    .Item("SettlementDetails_DelRows") = GRDSettlementDetails.GetDelRows
                    .Item("SettlementDetails_GridRecCnt") = GRDSettlementDetails.GetRecCnt
                    .Item("SetlmntID") = HDNSetlmntID.Value.ToString
                    .Item("BrId") = HDNBrId.Value.ToString
                End With

                If .Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsOprtnDetls").Rows.Add(.Tables("SAM_tBusnsOprtnDetls").NewRow())
                End If
                With .Tables("SAM_tBusnsOprtnDetls").Rows(0)
                    .Item("OptnID") = VLBOptnID.Text.ToString
                    .Item("GLHeadId") = VLBGLHeadId.Text.ToString
                    .Item("GLHeadName") = VLBGLHeadName.Text.ToString
                    ' SelectedItem is read directly, so the combo must have a selected item when
                    ' this runs; Page_Load fills its items with FnFillcombo.
                    .Item("GLHeadIdCD") = CBOGLHeadIdCD.SelectedItem.Value.ToString
                    .Item("SeqNo") = VLBSeqNo.Text.ToString
                    .Item("OptnTypeId") = VLBOptnTypeId.Text.ToString
                    .Item("OptnType") = VLBOptnType.Text.ToString
                    ' Check-box states are converted by FnRtnBlnValue, and FnRetriveFromDs reads
                    ' them back as strings through FnSetBlnValue.
                    .Item("WaiveAllowed") = FnRtnBlnValue(CHKWaiveAllowed)
                    .Item("Default") = FnRtnBlnValue(CHKDefault)
                    .Item("MainHead") = FnRtnBlnValue(CHKMainHead)
                End With

                If .Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsSetlmntOptns").Rows.Add(.Tables("SAM_tBusnsSetlmntOptns").NewRow())
                End If
                With .Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                    .Item("SetlmntId") = VLBSetlmntId.Text.ToString
                    .Item("SetlmntName") = VLBSetlmntName.Text.ToString
                    .Item("SNo") = VLBSNo.Text.ToString
                    .Item("GLHeadId_SAM_tBusnsSetlmntOptns") = VLBGLHeadId_SAM_tBusnsSetlmntOptns.Text.ToString
                    .Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns") = VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text.ToString
                    .Item("GLHeadGrp") = VLBGLHeadGrp.Text.ToString
                    .Item("IDHId") = VLBIDHId.Text.ToString
                    .Item("VchType") = VLBVchType.Text.ToString
                    .Item("WaiveAllowed_SAM_tBusnsSetlmntOptns") = FnRtnBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns)
                    .Item("Default_SAM_tBusnsSetlmntOptns") = FnRtnBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns)
                    .Item("HOApprvYN") = FnRtnBlnValue(CHKHOApprvYN)
                End With

                If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    .Tables("TBLCONTROLDEF").Rows.Add(.Tables("TBLCONTROLDEF").NewRow())
                End If
                With .Tables("TBLCONTROLDEF").Rows(0)
                    ' Hidden-field state, including the toolbar string built in Page_Load, is kept
                    ' with the record.
                    .Item("HDU_PK_ID") = HDN_HDU_PK_ID.Value.ToString
                    .Item("URL") = HDN_URL.Value.ToString
                    .Item("DynTlBrChange") = HdnDynTlBrChange.Value.ToString
                    .Item("DisableAll") = HDNDisableAll.Value.ToString
                End With

                If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                    .Tables("TBLOMTASK").Rows.Add(.Tables("TBLOMTASK").NewRow())
                End If
                ' Only the row count is ensured here; the task table's content is left to
                ' ProcClearOMTaskDS, which receives the whole dataset.
                ProcClearOMTaskDS(dsFlds)
            End With
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Fills the form and the status bar from row 0 of each table of dsFlds.
    ''' </summary>
    Function FnRetriveFromDs()
        Try
            ' The status-bar texts come from the entity collection, not from the dataset, so they
            ' reflect the current operation even for a blank record.
            sbRecStatus.InnerText = FnRtnColValue("evRecStatus")
            sbRecModifiedStatus.InnerText = FnRtnColValue("evRecModifiedStatus")
            sbModifiedBy.InnerText = FnRtnColValue("evModifiedBy")
            sbModifiedDate.InnerText = FnRtnColValue("evModifiedDate")
            With dsFlds
                ' Same blank-row guard as in FnAssignToDataset, so reading also adds a row to
                ' dsFlds when a table is empty.
                If .Tables("SAM_tBusnsOprtnMst").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsOprtnMst").Rows.Add(.Tables("SAM_tBusnsOprtnMst").NewRow())
                End If
                With .Tables("SAM_tBusnsOprtnMst").Rows(0)
                    ' FnChkDBNull with "String" lets the all-DBNull rows from FnInitDataset be
                    ' read into text controls.
                    TXTOprtnId.Text = FnChkDBNull(.Item("OprtnId"), "String")
                    VLBPrdID.Text = FnChkDBNull(.Item("PrdID"), "String")
                    DVLBPrdID.Text = FnChkDBNull(.Item("DPrdID"), "String")
                    VLBOprtnName.Text = FnChkDBNull(.Item("OprtnName"), "String")
                    VLBOprtnTypeID.Text = FnChkDBNull(.Item("OprtnTypeID"), "String")
                    'label taken from the column it was saved in
                    DVLBOprtnTypeID.Text = FnChkDBNull(.Item("OprtnType"), "String")
                End With

                If .Tables("TBLCONTROL").Rows.Count <= 0 Then
                    .Tables("TBLCONTROL").Rows.Add(.Tables("TBLCONTROL").NewRow())
                End If
                With .Tables("TBLCONTROL").Rows(0)
                    ' The grid properties named Get... are assigned here to restore each grid from
                    ' its saved XML, deleted rows and record count.
                    GRDOperationDetails.GetGridXml = FnChkDBNull(.Item("OperationDetails_GrdXml"), "String")
                    GRDOperationDetails.GetTotXml = FnChkDBNull(.Item("OperationDetails_TotXml"), "String")
                    GRDOperationDetails.GetDelRows = FnChkDBNull(.Item("OperationDetails_DelRows"), "String")
                    GRDOperationDetails.GetRecCnt = FnChkDBNull(.Item("OperationDetails_GridRecCnt"), "Int32")
                    HDNOptnID.Value = FnChkDBNull(.Item("OptnID"), "String")
                    GRDSettlementDetails.GetGridXml = FnChkDBNull(.Item("SettlementDetails_GrdXml"), "String")
                    GRDSettlementDetails.GetTotXml = FnChkDBNull(.Item("SettlementDetails_TotXml"), "String")
                    GRDSettlementDetails.GetDelRows = FnChkDBNull(.Item("SettlementDetails_DelRows"), "String")
                    GRDSettlementDetails.GetRecCnt = FnChkDBNull(.Item("SettlementDetails_GridRecCnt"), "Int32")
                    HDNSetlmntID.Value = FnChkDBNull(.Item("SetlmntID"), "String")
                    HDNBrId.Value = FnChkDBNull(.Item("BrId"), "String")
                End With

                If .Tables("SAM_tBusnsOprtnDetls").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsOprtnDetls").Rows.Add(.Tables("SAM_tBusnsOprtnDetls").NewRow())
                End If
                With .Tables("SAM_tBusnsOprtnDetls").Rows(0)
                    VLBOptnID.Text = FnChkDBNull(.Item("OptnID"), "String")
                    VLBGLHeadId.Text = FnChkDBNull(.Item("GLHeadId"), "String")
                    VLBGLHeadName.Text = FnChkDBNull(.Item("GLHeadName"), "String")
                    ' Clearing first drops any earlier selection. FindByValue returns Nothing when
                    ' the stored value is not in the list, as with a blank row, and the combo is
                    ' then left with no item selected.
                    CBOGLHeadIdCD.ClearSelection()
                    Dim GLHeadIdCDItem As System.Web.UI.WebControls.ListItem = CBOGLHeadIdCD.Items.FindByValue(FnChkDBNull(.Item("GLHeadIdCD"), "String"))
                    If GLHeadIdCDItem IsNot Nothing Then GLHeadIdCDItem.Selected = True
                    VLBSeqNo.Text = FnChkDBNull(.Item("SeqNo"), "String")
                    VLBOptnTypeId.Text = FnChkDBNull(.Item("OptnTypeId"), "String")
                    VLBOptnType.Text = FnChkDBNull(.Item("OptnType"), "String")
                    ' Check boxes are set from the stored strings, the reverse of FnRtnBlnValue in
                    ' FnAssignToDataset.
                    FnSetBlnValue(CHKWaiveAllowed, FnChkDBNull(.Item("WaiveAllowed"), "String"))
                    FnSetBlnValue(CHKDefault, FnChkDBNull(.Item("Default"), "String"))
                    FnSetBlnValue(CHKMainHead, FnChkDBNull(.Item("MainHead"), "String"))
                End With

                If .Tables("SAM_tBusnsSetlmntOptns").Rows.Count <= 0 Then
                    .Tables("SAM_tBusnsSetlmntOptns").Rows.Add(.Tables("SAM_tBusnsSetlmntOptns").NewRow())
                End If
                With .Tables("SAM_tBusnsSetlmntOptns").Rows(0)
                    VLBSetlmntId.Text = FnChkDBNull(.Item("SetlmntId"), "String")
                    VLBSetlmntName.Text = FnChkDBNull(.Item("SetlmntName"), "String")
                    VLBSNo.Text = FnChkDBNull(.Item("SNo"), "String")
                    VLBGLHeadId_SAM_tBusnsSetlmntOptns.Text = FnChkDBNull(.Item("GLHeadId_SAM_tBusnsSetlmntOptns"), "String")
                    VLBGLHeadIdCD_SAM_tBusnsSetlmntOptns.Text = FnChkDBNull(.Item("GLHeadIdCD_SAM_tBusnsSetlmntOptns"), "String")
                    VLBGLHeadGrp.Text = FnChkDBNull(.Item("GLHeadGrp"), "String")
                    VLBIDHId.Text = FnChkDBNull(.Item("IDHId"), "String")
                    VLBVchType.Text = FnChkDBNull(.Item("VchType"), "String")
                    FnSetBlnValue(CHKWaiveAllowed_SAM_tBusnsSetlmntOptns, FnChkDBNull(.Item("WaiveAllowed_SAM_tBusnsSetlmntOptns"), "String"))
                    FnSetBlnValue(CHKDefault_SAM_tBusnsSetlmntOptns, FnChkDBNull(.Item("Default_SAM_tBusnsSetlmntOptns"), "String"))
                    FnSetBlnValue(CHKHOApprvYN, FnChkDBNull(.Item("HOApprvYN"), "String"))
                End With

                If .Tables("TBLCONTROLDEF").Rows.Count <= 0 Then
                    .Tables("TBLCONTROLDEF").Rows.Add(.Tables("TBLCONTROLDEF").NewRow())
                End If
                With .Tables("TBLCONTROLDEF").Rows(0)
                    HDN_HDU_PK_ID.Value = FnChkDBNull(.Item("HDU_PK_ID"), "String")
                    HDN_URL.Value = FnChkDBNull(.Item("URL"), "String")
                    ' DynTlBrChange is restored here, and on a first load Page_Load then prefixes
                    ' the current toolbar action to it.
                    HdnDynTlBrChange.Value = FnChkDBNull(.Item("DynTlBrChange"), "String")
                    HDNDisableAll.Value = FnChkDBNull(.Item("DisableAll"), "String")
                End With

                If .Tables("TBLOMTASK").Rows.Count <= 0 Then
                    .Tables("TBLOMTASK").Rows.Add(.Tables("TBLOMTASK").NewRow())
                End If
                ' The task table goes to FnGetOMTaskGroup only after all controls are filled.
                FnGetOMTaskGroup(dsFlds)
            End With
        Catch
            Throw
        End Try
    End Function

#End Region

#Region "Parent Form Level Changes"

    'This screen has no parent-form controls
    Function FnClearParentFrmCtls()
        ' Nothing is cleared, and the function returns Nothing.
        Try
        Catch
            Throw
        End Try
    End Function

#End Region

End Class
End Namespace
