' Runs the page lifecycle for a Web Forms screen. Each request first checks the login session and
' menu permission, then builds or restores the entity values, caption XML, schema and dataset, and
' saves them back to storage and session at the end of Page_Load. On first load it fills three
' drop-down lists, writes an audit entry and may replay a parent or child button action held in
' session. PreRender clears the per-request session keys and registers client scripts. The two
' hidden-button handlers run toolbar or event actions, but only when Page_Load has not set
' blnStopEvents.
Imports System
Imports System.Xml
Imports System.ComponentModel
Imports System.Data

Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Web.HttpServerUtility
Imports WELNONOFRW.FRW.TTErrorHandler

Namespace WELNONO
Partial Public Class UL_FMarking_Add
    Inherits System.Web.UI.Page

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try

            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        Catch ex As Exception
            ' Every handler in this class recovers the same way: it publishes the exception,
            ' stores a message built from Err and strlang in Session("TTErrMsg"), then redirects
            ' to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim strscript As String
            Dim aa() As String
            ' Session.Timeout is in minutes, so it is converted to milliseconds for the client
            ' timer; for example, 20 minutes gives 1,200,000 ms before FnSessionEnded runs.
            strscript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", strscript)
            ' A missing user id also compares equal to "" under VB's loose comparison, so both
            ' cases send the browser to the login page and block the button handlers.
            If Session("evUsrId") = "" Then
                Dim strsc1a As String
                strsc1a = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", strsc1a)
                blnStopEvents = True
                Exit Sub
            End If
            ' Child status is worked out once on first load; later postbacks read it back from
            ' ViewState.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If
            Session("UNQID") = Session.SessionID
            aa = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' "-1" in the first element means the menu is allowed; any other value takes the
            ' refusal path, and element 1 holds the message to show.
            If aa(0) <> "-1" Then
                ' The first refusal shows the message page and sets the flag, and a later request
                ' with the flag set calls ProcBtnUp instead; either way the button events are
                ' stopped.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = aa(1)
                    FnShowMsgPage("PB", False)
                End If
                blnStopEvents = True
                Exit Sub
            Else
                ' The screen type arrives once through session; it is moved into ViewState and the
                ' hidden field, then cleared so that it is used only once.
                If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                    ViewState("ScrType") = Trim(Session("evScrType"))
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(ViewState("ScrType"))
                End If
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False

                ' An operation tag starting with "V" is a view, which restores the dataset from
                ' session; any other tag builds a new dataset and entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                    FnInitDataset()
                    procInitEntVar()


                Else
                    GetDsfldsFrmSession()


                End If
                ProcAsgnEntValues()

                ' The caption XML is filled in through the DOM and serialized again; caption and
                ' schema go into ViewState so postbacks can restore them without rebuilding.
                StrXmlCaption = FnXMLforCaption()
                Dim xmlDoc As XmlDocument
                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                FnFillcombo(CBOCertType, "TAXEXMP")
                FnFillcombo(CBOTaxReason, "EXMPTYPE")
                FnFillcombo(CBOAutoMaturity, "AUTOMATURITY")
                Format(TTDCertIssDt.Text, Global_asax.DateFormat)
                Format(TTDEndDt.Text, Global_asax.DateFormat)
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                ' A button recorded in session before this page was opened is replayed here, and
                ' its key is removed first so it fires only once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim strAxn As String
                        ' The session key prefix comes from position 2 of the hidden query-string
                        ' value; an empty parent action returns before the storage saves at the
                        ' end of Page_Load.
                        strAxn = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        If strAxn = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", strAxn, False)

                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()

                        ' The parent's dataset is copied into Session("Dsflds") for the task and
                        ' toolbar steps, then reloaded into dsFlds and the key removed.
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
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' A top-level page with no toolbar action, or with "Z", starts in the
                        ' cancelled state.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    Dim objOFnRes As Object
                    objOFnRes = FnPageInitFuncs()
                    ' "-1" means the init functions succeeded; anything else shows the message
                    ' page for the current operation letter and exits, skipping the saves below.
                    If objOFnRes <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    ' The toolbar value is put in front of any existing content with a "#"
                    ' separator; for example, "A" and "x" give "A#x".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else

                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()

            End If
            ' Saved on every request that reaches this point, so the next postback's
            ' GetEntColFrmStorage and GetDsfldsFrmSession see the current state.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' Fills a drop-down from list items fetched for strPurpose, using a request built from the
    ''' entity collection and dsFlds, and keeps the user's previous selection by value; errors are
    ''' rethrown to the calling handler.
    ''' </summary>
    Private Function FnFillcombo(ByVal ctrlName As DropDownList, ByVal strPurpose As String)
        Try
            Dim i, inttotRows As Integer
            Dim StrVal As String = "<Select>"
            Dim strValf As String = ""

            Dim Dtset As DataSet
            Dim BKCdDt As DataTable
            ' The entity date-time is stamped before the request XML is built, so the lookup
            ' carries the current time.
            FnChangeColValues("evDateTime", Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, False)

            Dtset = objTdll.FnXMLToDS(objOMan.FnRtnListItem(strPurpose, objXmlMsg.FuncSetXMLString(ColnEntVar, dsFlds, StrErrMsg)), "")
            If Not IsNothing(ctrlName.SelectedItem) Then
                StrVal = ctrlName.SelectedItem.Text
                strValf = ctrlName.SelectedItem.Value
            End If
            ctrlName.Items.Clear()
            ' A "<Select>" entry with an empty value is always first, even when the lookup returns
            ' no rows.
            ctrlName.Items.Add(New ListItem("<Select>", ""))

            If (Dtset.Tables.Count > 0) Then
                BKCdDt = Dtset.Tables(0)
                If BKCdDt.Rows.Count > 0 Then
                    inttotRows = BKCdDt.Rows.Count - 1
                    For i = 0 To inttotRows
                        ' With two or more columns, column 0 is the text and column 1 the value; a
                        ' single column is used for both.
                        If BKCdDt.Columns.Count > 1 Then
                            ctrlName.Items.Add(New ListItem(BKCdDt.Rows(i).Item(0), BKCdDt.Rows(i).Item(1)))
                        Else
                            ctrlName.Items.Add(New ListItem(BKCdDt.Rows(i).Item(0), BKCdDt.Rows(i).Item(0)))
                        End If
                    Next
                End If
                BKCdDt = Nothing
            End If
            ' The old selection is restored only if its value is still among the reloaded items.
            Dim liSelItem As ListItem = ctrlName.Items.FindByValue(FnChkDBNull(strValf, "String"))
            If Not IsNothing(liSelItem) Then liSelItem.Selected = True
        Catch
            Throw
        End Try
    End Function
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strscript, stPrtQues As String
        Try
            stPrtQues = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On first load, the parent action and CALLED keys used during Page_Load are removed
            ' so that a later page does not reuse them.
            If Not IsPostBack Then
                If Not Session(stPrtQues + "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(stPrtQues + "PrntTlBarAXN")
                End If

                If Not Session(stPrtQues + "CALLED") Is Nothing Then
                    Session.Remove(stPrtQues + "CALLED")
                End If
            End If
            ' The task script is built only if nothing has registered it earlier in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If
            strscript = "<script language=JavaScript>"
            strscript = strscript & "fnOnProcessEnd();<"
            strscript = strscript & "/script>"
            RegisterStartupScript("OnProcessEnd", strscript)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' The trimmed toolbar code from the hidden field chooses the action.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim strSpl As String
            Dim objOFnRes As Object
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            objOFnRes = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' "-1" means the event functions succeeded; on failure the event source is recorded in
            ' ViewState as "True#btnHidden" before the message page is shown.
            If objOFnRes <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A non-empty special value from the event result is emitted as a client startup
                ' script.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    strSpl = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSpl)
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
