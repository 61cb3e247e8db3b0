#Region "Imports Directives"
Imports System
Imports System.Data
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Resources
Imports System.Web
Imports System.Web.UI.HtmlControls
Imports Scripting
Imports System.DBNull
Imports TTSelector
Imports TTDataAccess
Imports TTUserManagement
Imports System.Xml
Imports System.Xml.XPath
Imports FRWExceptionMgr = WELNONOFRW.FRW.TTErrorHandler
#End Region

#Region "Application Layer"
#Region "User Interface Layer"
#Region "Operations Layer"
#Region "Business Rules Entity "

Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page

#Region "Procedures"

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            InitializeComponent()
        Catch ex As Exception
            ' The exception is published first. Its message is then stored in the session for the
            ' error page that the redirect opens.
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    'Load Business Rules Entity view screen
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim StrAryRtn() As String
        Dim SessionExprst As String
        Dim doc As XmlDocument
        Dim strNotFoundPg As String
        Dim strTmptoolbartext As String

        'UPGRADE_NOTE: Object StrMsg may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim StrMsg As Object

        Try
            ' Session.Timeout is in minutes, so it is multiplied by 60 and by 1000 to get the
            ' milliseconds setTimeout expects. For example, 20 minutes gives 1,200,000 ms. The
            ' timer restarts on every render, including postbacks.
            SessionExprst = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            RegisterStartupScript("SessionExp", SessionExprst)
            'If the user Id is blank then control returned to the Login screen
            If Session("evUsrId") = "" Then
                ' This branch exits before the menu security check and before entity storage and
                ' the dataset are written back at the end of Page_Load.
                strNotFoundPg = "<SCRIPT language='javascript'>" & "FnLinkUp('/UI_login.aspx')" & "</SCRIPT>"
                RegisterStartupScript("Login", strNotFoundPg)
                blnStopEvents = True
                Exit Sub
            End If
            'Defect ID: 7503
            If IsPostBack = False Then
                'Logic to verify whether current page is called as child page or not
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' On postback the child-page flag is not worked out again. It is read from
                ' ViewState, so the first load must have stored it there.
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If


            ''''THIS SECTION SHOULD NOT BE MODIFYED '''''
            Session("UNQID") = Session.SessionID
            ' This menu check runs on every request, postbacks included. The date is formatted
            ' with Global_asax.DateFormat and joined to the time of day with two spaces.
            StrAryRtn = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            'check if security function returned any error
            If StrAryRtn(0) <> "-1" Then
                'check is the information msg was already displayed once to the user
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If ViewState("IsFromPostBack") = "True" Then
                    'This block of code will be called from the second click onward.
                    'So just call the button up function rather than showing the message page
                    ProcBtnUp()
                    ' The "True" string in ViewState marks that the message was already shown
                    ' once, so later failures go straight to ProcBtnUp.
                    blnStopEvents = True
                    Exit Sub
                Else
                    'This block of code will be called when user clicks for the first time.
                    ViewState("IsFromPostBack") = "True"
                    ' StrRtnErrMsg must be set before FnShowMsgPage runs.
                    StrRtnErrMsg = StrAryRtn(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If

            ''''THIS SECTION SHOULD NOT BE MODIFYED '''''

            'when we be back from any reports page then set the screentype again as empty
            If (Session("evScrType") <> Nothing) And (Trim(Session("evScrType")) <> "") Then
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ViewState("ScrType") = Trim(Session("evScrType"))
                ' The screen type is moved into ViewState and cleared from the session, so a later
                ' screen does not pick it up. HdnScrType carries it to the client.
                Session("evScrType") = ""
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If

            ' Entity columns must be loaded before any FnRtnColValue call below reads them.
            GetEntColFrmStorage()
            ProcRefreshSessions()
            'This part of the code will only be executed in the First instance when the page loads
            If IsPostBack = False Then
                If IsChildPage = False Then
                    BtnParent.Visible = False
                End If
                BtnClose.Visible = False
                ' A first character of "V" in evOprtnTag means the dataset is taken from the
                ' session rather than initialised anew.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' The caption XML is built, changed through the DOM and serialised again. It is
                ' saved in ViewState because postbacks read it back from there instead of
                ' rebuilding it.
                StrXmlCaption = FnXMLforCaption()
                doc = New XmlDocument
                doc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(doc)
                StrXmlCaption = doc.InnerXml
                'UPGRADE_WARNING: Couldn't resolve default property of object objOMan. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objOMan.ScrXmlCaption = StrXmlCaption
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ViewState("StrXmlCaption") = StrXmlCaption
                ' The schema is also kept in ViewState, so postbacks can restore it without dsFlds
                ' being rebuilt.
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                'UPGRADE_WARNING: Couldn't resolve default property of object objOMan. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objOMan.ScrXmlSchema = StrDetXmlSchema
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' The page-load audit entry is written only on a fresh load, never on a postback.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set in BtnParent_ServerClick. Each value is removed before it is
                ' handled, so the action runs only once.
                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        ' Parent keys in the session are prefixed with the page name from
                        ' FnRetPageHdnVal(..., 2). Page_PreRender clears the same keys.
                        strTmptoolbartext = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                        ' With no stored parent toolbar action, Page_Load stops here. It also
                        ' skips writing storage back at the end.
                        If strTmptoolbartext = "" Then
                            Exit Sub
                        End If
                        ' Changing evOprtnTag here is why the tag is checked again further down
                        ' rather than reusing the earlier test.
                        FnChangeColValues("evOprtnTag", strTmptoolbartext, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Session("Dsflds") holds the parent's dataset only while the toolbar
                        ' action is replayed. It is copied back into dsFlds and removed
                        ' afterwards.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ' ToolTxt is set to the parent's toolbar action so FnToolbarActions
                        ' replays it.
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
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
                        ' A toolbar value of "Z" or an empty one on a top-level screen runs the
                        ' cancel action.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    StrMsg = FnPageInitFuncs()
                    ' FnPageInitFuncs returns "-1" on success. Any other value shows a message and
                    ' stops the load.
                    If StrMsg <> "-1" Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    Else
                        FnRetriveFromDs()
                        'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                        'ViewstateOriginal State for onScreen OM methods
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                End If
            Else

                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                StrDetXmlSchema = CStr(ViewState("StrDetXmlSchema"))
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                StrXmlCaption = CStr(ViewState("StrXmlCaption"))
                'UPGRADE_WARNING: Couldn't resolve default property of object objOMan. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objOMan.ScrXmlCaption = StrXmlCaption
                'UPGRADE_WARNING: Couldn't resolve default property of object objOMan. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()

            End If
            ' Entity columns and the dataset are written back only when the load reaches this
            ' point. Every Exit Sub above skips this step.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim strJsOnProcessEnd As String
        Dim strPageName As String
        Try
            strPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            'Remove the Parent Screens tinmapp only when page is fresh (non postback)
            If IsPostBack = False Then
                ' Parent keys are removed only on a fresh load, after Page_Load has used them, so
                ' postbacks never see them.
                If Session(strPageName + "PrntTlBarAXN") IsNot Nothing Then
                    Session.Remove(strPageName + "PrntTlBarAXN")
                End If

                If Session(strPageName + "CALLED") IsNot Nothing Then
                    Session.Remove(strPageName + "CALLED")
                End If
            End If

            ' FnExecuteTask(True) runs only when nothing was registered under the "ExecuteTask"
            ' key earlier in this request.
            If IsStartupScriptRegistered("ExecuteTask") = False Then
                FnExecuteTask(True)
            End If

            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            ' If the control is disabled then make it look like enabled
            strJsOnProcessEnd = "<script language=JavaScript>"
            strJsOnProcessEnd += "fnOnProcessEnd();<"
            strJsOnProcessEnd += "/script>"
            RegisterStartupScript("OnProcessEnd", strJsOnProcessEnd)

        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "User-Defined Event Handlers"
    'btn handlers
    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub

        Dim StrRtnTrnBlk As Object
        Dim StrFailMsg As String

        Try
            ' The attribute is added during the click, so it only affects the next render.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            StrRtnTrnBlk = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' FnUIEventRtnFuncs returns "-1" on success. Any other value shows a message and
            ' fetches the OM task group for dsFlds.
            If StrRtnTrnBlk <> "-1" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object ViewState(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()

                ' RegisterStartupScript writes evOMSplValue to the page exactly as it is, so the
                ' value must already be complete script markup.
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    StrFailMsg = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrFailMsg)
                End If
            End If
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' An error flag of "1" resets both the current and the previous toolbar value to "Z"
            ' before returning to the previous toolbar action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' ProcBtnUp runs before the flag is set. Page_Load reads BtnTriggered on the next
            ' fresh load.
            ProcBtnUp()
            'Load parent from child
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch ex As Exception
            FRWExceptionMgr.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRWExceptionMgr.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

End Class
End Namespace

#End Region
#End Region
#End Region
#End Region
