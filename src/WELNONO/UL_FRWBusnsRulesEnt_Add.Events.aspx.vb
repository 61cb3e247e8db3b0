' Runs the page lifecycle and hidden-button postbacks of a rule-entry screen. Page_Load checks the
' session user and menu permission, then restores per-request state from session and ViewState. On
' the first request it also builds the dataset, caption XML and combos and replays any pending
' button action; later postbacks reload the schema and caption from ViewState. Every button
' handler checks blnStopEvents, which Page_Load sets after redirecting to login, showing a message
' page or running ProcBtnUp, so no toolbar action runs on those requests. Page_PreRender clears
' the parent-page session keys, runs the pending task and registers the closing script.
#Region "Imports Directives"
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.Data
Imports System.Web.UI

Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.HttpContext
Imports Microsoft.VisualBasic.FileSystem
Imports System.Web.HttpServerUtility

Imports System.Web.Configuration

Imports TTDateWeb.DTP
Imports TTSelector.FRWSelector
Imports WELNONO.TAB
Imports WELNONO.CollPopup
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Web.UI.Page
Imports System.Web.UI.Control
Imports System.Web.UI.WebControls.WebControl
Imports WELNONO.SAM
Imports WELNONOFRW.FRW.TTAuditTrail
#End Region


Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_Add
    Inherits System.Web.UI.Page

#Region "Auto Gen"

    Protected WithEvents TXTIsPrevWhere As TTtext.FRW.TTtext

    Protected WithEvents TXTLKeyField As TTtext.FRW.TTtext

    Protected WithEvents TXTLKeyFieldSchema As TTtext.FRW.TTtext

    Protected WithEvents TXTLoprtndFldName As TTtext.FRW.TTtext

    Protected WithEvents TXTLoprtndPath As TTtext.FRW.TTtext

    Protected WithEvents TXTNotOperator As TTtext.FRW.TTtext

    Protected WithEvents TXTRKeyField As TTtext.FRW.TTtext

    Protected WithEvents TXTRKeyFieldSchema As TTtext.FRW.TTtext

    Protected WithEvents TXTRoprtndFldName As TTtext.FRW.TTtext

    Protected WithEvents TXTRoprtndPath As TTtext.FRW.TTtext

    Protected WithEvents TXTSPName As TTtext.FRW.TTtext

    Protected WithEvents TXTSubRuleId As TTtext.FRW.TTtext

    Protected WithEvents TXTSuccessKeyField As TTtext.FRW.TTtext

    Protected WithEvents TXTSuccessMsgFlds As TTtext.FRW.TTtext

    Protected WithEvents TXTSuccessMsgId As TTtext.FRW.TTtext

    Protected WithEvents VCBOLoprtndType As Label

    Protected WithEvents VCBOoprtr As Label

    Protected WithEvents VCBORoprtndType As Label

    Protected WithEvents VGRDGRDSubRules As Label

    Protected WithEvents VTTNSeqOrder As Label

    Protected WithEvents VTXTBRuleId As Label

    Protected WithEvents VTXTDataType As Label

    Protected WithEvents VTXTDescription As Label

    Protected WithEvents VTXTFailureMsgId As Label

    Protected WithEvents VTXTLoprtndFldName As Label

    Protected WithEvents VTXTRoprtndFldName As Label

    Protected WithEvents VTXTSPName As Label

    Protected WithEvents VTXTSuccessMsgId As Label

    Protected WithEvents LTXTPGCaption As Label

    Protected WithEvents LTXTGN_SubRuleDetails As Label

    Protected WithEvents btnHidden As HtmlInputButton

#End Region

#Region " Web Form Designer Generated Code "

#Region "Declaration Part"

    Protected WithEvents divDet As System.Web.UI.HtmlControls.HtmlGenericControl  'Panel where details of the entity is displayed
    Protected WithEvents divKeyF As System.Web.UI.HtmlControls.HtmlGenericControl 'Panel where Search results of the entity is displayed
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request


#End Region

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' This is the error path every handler in the page uses: publish the exception, build
            ' a user message from the Err number, description and strlang, store it in
            ' Session("TTErrMsg") and redirect to the shared error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

#End Region

#Region "Auto created Functions"

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim strMyScriptExpired, strScript1 As String
        Dim Arl_STMnu() As String
        Dim RtnDocXmlCaption As XmlDocument

        Try


            'Check for Validation of Session

            strMyScriptExpired = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            ' The delay converts Session.Timeout minutes to milliseconds, so a 20 minute timeout
            ' gives 20 * 60 * 1000 = 1,200,000 ms before FnSessionEnded runs on the client. It is
            ' registered before the login check, so it goes out on every response.
            Me.RegisterStartupScript("SessionExp", strMyScriptExpired)

            'Redirect to home page
            If Session("evUsrId") = "" Then
                ' With no user id in session the redirect to login is done only by client script.
                ' blnStopEvents keeps the button handlers from running, and Exit Sub skips all
                ' later loading, including the storage writes at the end.
                strScript1 = "<SCRIPT language='javascript'>" & "FnLinkUp('/UI_login.aspx')" & "</SCRIPT>"
                Me.RegisterStartupScript("Login", strScript1)
                blnStopEvents = True
                Exit Sub
            End If

            ' On the first request FnVerifyChildPage decides IsChildPage. On postbacks the flag is
            ' read back from ViewState, so the postback branch depends on that value having been
            ' kept there.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()

            Else
                IsChildPage = ViewState("IsChildPage")
            End If

            Session("UNQID") = Session.SessionID

            'Check whether if the user is authorised to view the screen
            Arl_STMnu = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            ' A first element other than "-1" means the menu check did not pass, and the second
            ' element carries the message. The first refusal sets IsFromPostBack and shows the
            ' message page. A later refusal, with the flag already "True", runs ProcBtnUp instead.
            ' Both paths stop the button handlers.
            If Arl_STMnu(0) <> "-1" Then
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = Arl_STMnu(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If


            ' The screen type is a one-shot hand-off. It is copied into ViewState and the hidden
            ' field, and the session entry is then blanked so another page does not pick it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If


            ' Entity columns are loaded from storage before the refresh. The postback branch loads
            ' them again together with the dataset, so both branches work on current values.
            GetEntColFrmStorage()
            ProcRefreshSessions()


            'if there is no postback means first time loading of the page
            'Operations to be done in first time here
            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                'Initializing default Xml Schema in dataset
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    ' An operation tag starting with "V" is view mode, where the dataset comes
                    ' from session. Any other tag starts from a fresh dataset and entity
                    ' variables.
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If

                'Assigning Enterprise variables values into the controls in the Page
                ProcAsgnEntValues()

                'XML Doc from Dataset for filling caption
                StrXmlCaption = FnXMLforCaption()

                'Asigning No data Matched Message in Caption from Lang Dictionary
                RtnDocXmlCaption = New XmlDocument
                ' The caption XML is round-tripped: it is loaded, edited by ProcAsgnValToCaptn,
                ' serialised back through InnerXml, and then kept in objOMan and ViewState so
                ' postbacks can restore it without rebuilding.
                RtnDocXmlCaption.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(RtnDocXmlCaption)
                StrXmlCaption = RtnDocXmlCaption.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption

                'XML Doc from Dataset for filling Screen Details
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                ' The schema of dsFlds is saved the same way as the caption, for reuse on
                ' postback.
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema

                'Inserting into Audit Trail ======================
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                'Filling Enumerations
                FnFillcombo(CBOoprtr, "OPR")
                ' Both the left and the right operand type combos are filled from the same "LT"
                ' enumeration.
                FnFillcombo(CBOLoprtndType, "LT")
                FnFillcombo(CBORoprtndType, "LT")
                'Getting data to populate the form based on the operation tag
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                'Session IF Started From BTN ACTIONS
                If Not Session("BtnTriggered") Is Nothing Then
                    ' BtnTriggered is set by an earlier request, for example the BtnParent
                    ' handler. It is removed before acting so that a refresh does not replay the
                    ' action.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' The parent's toolbar action and dataset are stored under keys prefixed
                        ' with FnRetPageHdnVal(..., 2). If the action is empty, Exit Sub leaves
                        ' the rest of the load undone, including the final storage writes, and
                        ' blnStopEvents stays False.
                        Dim PrntTlBarAXN As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        If PrntTlBarAXN = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", PrntTlBarAXN, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The parent's dataset is placed in Session("Dsflds") before the task and
                        ' toolbar action run. Afterwards dsFlds is taken back from that entry, the
                        ' entry is removed, and the form is filled again from it.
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

                ' In the non-view modes a child page shows BtnParent and re-initialises from
                ' session variables. A standalone page shows BtnClose and runs the cancel action
                ' when the toolbar value is "Z" or empty.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If

                    Dim ReturnValue As Object = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" when it succeeds. Any other value shows the
                    ' message page for the first letter of the operation tag and ends the load
                    ' early.
                    If ReturnValue <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        ' The current toolbar value is prefixed with '#'. For example, toolbar "A"
                        ' and an existing "X" give "A#X".
                        HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                        'Sets the Task for OnMenu Code Behind
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else
                ' On postback the schema and caption are taken from ViewState rather than rebuilt,
                ' and entity columns and the dataset are reloaded from storage.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' The state is written back only when no earlier Exit Sub was taken. Every early exit
            ' skips these two writes.
            AsgnEntColintoStorage()
            'Storing the Dsflds content into Session
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try

    End Sub

    ''' <summary>
    ''' Runs after Page_Load and any button handler, so the session keys it removes have already
    ''' been read by the BtnParent/BtnUp replay.
    ''' </summary>
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim strScript As String
        Dim strPrntPgKey As String
        Try

            strPrntPgKey = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not IsPostBack Then
                ' Both parent keys are cleared only on the first load, after the replay branch in
                ' Page_Load has consumed them.
                If Not Session(strPrntPgKey & "PrntTlBarAXN") Is Nothing Then Session.Remove(strPrntPgKey & "PrntTlBarAXN")
                If Not Session(strPrntPgKey & "CALLED") Is Nothing Then Session.Remove(strPrntPgKey & "CALLED")
            End If

            ' FnExecuteTask(True) runs unless a startup script under the key "ExecuteTask" is
            ' already registered in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)

            ' A stored OM task group is re-registered on every render, both on the first load and
            ' on postbacks.
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

            strScript = "<script language=JavaScript>"
            ' The tag text is split across two concatenations. Joined, the script reads
            ' fnOnProcessEnd(); closed by </script>, and it is registered last as the
            ' end-of-processing signal.
            strScript = strScript & "fnOnProcessEnd();<"
            strScript = strScript & "/script>"

            Me.RegisterStartupScript("OnProcessEnd", strScript)



        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

#End Region

#Region "Auto generated function to change when PageEnt changed"

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' The trimmed toolbar value picks the action; the second argument is False here, while
            ' the BtnParent/BtnUp replay in Page_Load passes True.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub
        Dim evClkVal As Object
        Dim strMyScript1 As String
        Try
            If blnStopEvents Then Exit Sub
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            ' FnUIEventRtnFuncs returns "-1" when it succeeds. Any other value stores
            ' "True#btnHidden" in IsFromEvent, shows the message page for the toolbar value and
            ' reloads the OM task group from dsFlds.
            evClkVal = FnUIEventRtnFuncs("btnHidden", "ServerClick") 'Calling standard Control Events
            'If the return value is other than -1 means there is switch to view on error so disabling all, storing event name
            If evClkVal <> "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' When the control event leaves a non-empty evOMSplValue, it is emitted as a
                ' startup script under the key "btnHidden".
                If FnRtnColValue("evOMSplValue") <> "" Then
                    strMyScript1 = FnRtnColValue("evOMSplValue")
                    Page.RegisterStartupScript("btnHidden", strMyScript1)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub


#End Region

#Region "Auto generated function to change when PageEnt changed to GHU screen"
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' HdnErrMsgvalue "1" resets both toolbar fields to "Z" and reverts to the previous
            ' toolbar action. Any other value runs the GHU toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try
    End Sub

#End Region
#Region "Auto Gen"


    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As EventArgs) Handles BtnParent.ServerClick
        Try

            If blnStopEvents Then Exit Sub
            ' ProcBtnUp runs first, and then BtnTriggered is set. The next first-load that reads
            ' the flag takes the BtnParent branch in Page_Load.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")

        End Try

    End Sub
#End Region
End Class
End Namespace
