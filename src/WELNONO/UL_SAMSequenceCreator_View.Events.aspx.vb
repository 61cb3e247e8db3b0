' Runs the request lifecycle of a page that edits one record through a toolbar. Page_Load checks
' the logged-in user and menu access, then loads the entity collection and the field dataset
' (dsFlds) from session or builds them fresh. On the first load it also builds the caption XML and
' schema for objOMan and replays any parent or up navigation that an earlier request recorded in
' Session("BtnTriggered"). Each button handler returns at once when blnStopEvents is set;
' otherwise it passes the toolbar code in ToolTxt to the action routines. The ViewState flags
' IsFromPostBack, IsFromEvent and PreTBAction carry across requests which message was shown, so
' btnHdnErrMsg can decide how to continue after the user answers it.
Imports System.Xml
Imports WELNONOFRW.FRW.TTErrorHandler.TTException
Imports System.Web
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTReports
Imports WELNONO.SAM
Imports WELNONO.SAM.OM
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports System.Web.UI

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Language value passed to GetErrMsg when an error message is built; Page_Unload resets it to
    ''' Nothing.
    ''' </summary>
    Dim strlang As String
    ''' <summary>
    ''' Holds strResult(1) from a failed menu check just before FnShowMsgPage("PB") is called.
    ''' </summary>
    Dim StrRtnErrMsg As String
    ''' <summary>
    ''' Caption XML built on the first load; it is kept in ViewState and reassigned to objOMan on
    ''' every postback instead of being rebuilt.
    ''' </summary>
    Dim StrXmlCaption As String
    ''' <summary>
    ''' Schema of dsFlds, taken on the first load and restored from ViewState on postbacks, like the
    ''' caption.
    ''' </summary>
    Dim StrDetXmlSchema As String
    ''' <summary>
    ''' Field dataset for the screen, filled by FnInitDataset or GetDsfldsFrmSession; Page_Load ends
    ''' by calling AsgnDsfldsintoSession.
    ''' </summary>
    Dim dsFlds As DataSet
    Private ColnEntVar() As Collection
    ''' <summary>
    ''' Compared with "V", together with ViewState("PreTBAction"), when btnHdnErrMsg resets the
    ''' toolbar.
    ''' </summary>
    Dim StrScrType As String
    ''' <summary>
    ''' FnVerifyChildPage runs on the first load, and postbacks read this back from
    ''' ViewState("IsChildPage"). It decides whether BtnParent or BtnClose is shown and whether
    ''' "BtnUp" is recorded.
    ''' </summary>
    Dim IsChildPage As Boolean

    Protected WithEvents BtnParent As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnClose As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnGetIt As System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' FnRetPageHdnVal reads parts of this value: part 1 is sent to the security check and audit,
    ''' and part 2 prefixes the per-screen Session keys (PrntTlBarAXN, Dsflds, EntColl, CALLED).
    ''' </summary>
    Protected WithEvents HdnPageQryStrVal As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnScrType As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents HdnErrMsgvalue As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' Current toolbar action code posted by the client, such as "Z", "C" or "V"; every handler
    ''' trims it before use.
    ''' </summary>
    Protected WithEvents ToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PrevToolTxt As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' On the first load the current ToolTxt and "#" are prefixed to this value, e.g. "Z" and "abc"
    ''' give "Z#abc".
    ''' </summary>
    Protected WithEvents HdnDynTlBrChange As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnHidden As System.Web.UI.HtmlControls.HtmlInputButton

    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            ' Converts Session.Timeout from minutes to milliseconds, e.g. 20 minutes gives
            ' 20*60*1000 = 1200000, so the client calls FnSessionEnded when the server session
            ' would lapse.
            Dim Str As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
            'to raise an event when session ends
            Page.RegisterStartupScript("SessionExp", Str)

            Dim StrScript As String
            ' A missing user id compares equal to "" in this late-bound comparison. blnStopEvents
            ' then keeps the button handlers, which run after Load in the same request, from doing
            ' anything.
            If Session("evUsrId") = "" Then
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                Page.RegisterStartupScript("Login", StrScript)
                blnStopEvents = True
                Exit Sub
            End If

            ' The child status and screen sessions are worked out only once; postbacks reuse the
            ' flag saved in ViewState.
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                IsChildPage = ViewState("IsChildPage")
            End If
            Session("UNQID") = Session.SessionID
            ' "-1" in strResult(0) means the menu is valid; any other value means access is
            ' refused, and strResult(1) carries the message.
            Dim strResult() As String = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString(), Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If strResult(0) <> "-1" Then
                ' The first refusal sets IsFromPostBack and shows the message page. A later
                ' refusing request that finds the flag already "True" calls ProcBtnUp instead of
                ' showing the message again.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                End If
                StrRtnErrMsg = strResult(1)
                FnShowMsgPage("PB", False)
                blnStopEvents = True
                Exit Sub
            End If
            ' Hand-off value: it is moved into ViewState and the session copy is blanked, so only
            ' this page load picks it up.
            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False
                ' An operation tag that starts with "V" reuses the dataset kept in session; any
                ' other tag builds a fresh dataset and entity variables.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()
                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                StrXmlCaption = FnXMLforCaption()
                ' The caption is loaded into an XmlDocument so ProcAsgnValToCaptn can fill it,
                ' then serialized back with InnerXml.
                Dim objXML As New XmlDocument
                objXML.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(objXML)
                StrXmlCaption = objXML.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption
                ' Both the caption and the schema go into ViewState because postbacks take them
                ' from there.
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ' BtnTriggered is set by BtnParent_ServerClick or btnHdnErrMsg before they
                ' navigate away. It is removed before being acted on, so the replay happens only
                ' once.
                If Not Session("BtnTriggered") Is Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim strTBAction As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' With no saved parent toolbar action, Page_Load returns here and skips
                        ' the storage calls at its end.
                        If strTBAction = "" Then
                            Exit Sub
                        End If
                        FnChangeColValues("evOprtnTag", strTBAction, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The screen-prefixed dataset is exposed under the plain "Dsflds" key
                        ' while FnExecuteTask and FnToolbarActions run. It is then read back into
                        ' dsFlds and the key is removed.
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
                ' For tags other than "V", a child page shows BtnParent and reloads its dataset
                ' and session values. A top-level page shows BtnClose and cancels when the toolbar
                ' code is "Z" or empty.
                If Not (Left(FnRtnColValue("evOprtnTag"), 1) = "V") Then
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
                    Dim objErr As Object
                    objErr = FnPageInitFuncs()
                    ' Any result other than "-1" counts as a failure. Setting IsFromPostBack sends
                    ' the answer to the message that follows down the ProcBtnUp branch of
                    ' btnHdnErrMsg.
                    If objErr <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ' Records the task group in effect after the first load.
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                ' Postbacks skip all the set-up above and only restore the cached XML, the entity
                ' collection and the dataset.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If

            ' Reached only by paths that did not leave early, so state is saved again after every
            ' full load.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            ' Every handler here reacts the same way to any exception: it publishes it, stores the
            ' built message in Session("TTErrMsg") and redirects to the error page.
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Try
            Dim strCalsceenname As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not IsPostBack Then
                ' Clears the parent's hand-off keys on the first render, after Page_Load has
                ' already read PrntTlBarAXN.
                If Not Session(strCalsceenname & "PrntTlBarAXN") Is Nothing Then Session.Remove(strCalsceenname & "PrntTlBarAXN")
                If Not Session(strCalsceenname & "CALLED") Is Nothing Then Session.Remove(strCalsceenname & "CALLED")
            End If

            ' Skips FnExecuteTask when an "ExecuteTask" startup script is already registered in
            ' this request, so it is not registered twice.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)
            If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)


            Dim StrScript As String = "<script language=JavaScript>"

            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            ' Registered on every request, including those stopped for a missing login.
            Page.RegisterStartupScript("OnProcessEnd", StrScript)

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' Passes the trimmed toolbar code with False as the second argument; replayed actions
            ' elsewhere pass True.
            FnToolbarActions(ToolTxt.Value.Trim(), False)
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim MyObj As Object = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' "-1" means the event succeeded. On failure, IsFromEvent becomes "True#btnHidden",
            ' which btnHdnErrMsg later splits to return focus to btnHidden.
            If MyObj <> "-1" Then
                ViewState("IsFromEvent") = "True" + "#" + "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If

            FnRetriveFromDs()
            FnAssgnSessValFrmOM()
            ' A non-empty evOMSplValue is registered unchanged as a startup script.
            If Not FnRtnColValue("evOMSplValue") = "" Then
                Dim Str As String = FnRtnColValue("evOMSplValue")
                Page.RegisterStartupScript("btnHidden", Str)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            'HdnErrMsgvalue.Value incase when pressing Get for Date Undefined and returns 1
            If HdnErrMsgvalue.Value = "1" Then
                'to reset to grew toolbar when pressing Get for Date Undefined
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                ' Restores the toolbar after the "Z" reset above.
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            ProcBtnUp()
            ' The next non-postback Page_Load that finds this value replays the parent toolbar
            ' action saved under the screen-prefixed key.
            Session("BtnTriggered") = "BtnParent"

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()

        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim boolCancel As Boolean = False
            Dim strHdnErrMsgvalue As String = HdnErrMsgvalue.Value
            ' A "Y" answer counts only when the stored message contains the BRExceptions type. The
            ' override is then allowed and the previous toolbar action is run again.
            If strHdnErrMsgvalue = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim(), True)
                HdnErrMsgvalue.Value = ""
            Else
                ' The message came from a refused access or a failed page start, so the page moves
                ' up. It records "BtnUp" only for a child page, resets the flag and clears the
                ' prefixed entity and dataset keys.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                    ViewState("IsFromPostBack") = "False"
                    Dim strPageQryStrVal As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(strPageQryStrVal & "EntColl") = Nothing
                    Session(strPageQryStrVal & "Dsflds") = Nothing
                    Exit Sub
                Else
                    If Not IsNothing(ViewState("IsFromEvent")) Then
                        ' Example: "True#btnHidden" splits into two parts, so IsFromEvent becomes
                        ' "True" and focus goes to btnHidden.
                        Dim ArrFromEvent() As String = ViewState("IsFromEvent").Split("#")
                        Select Case ArrFromEvent.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = ArrFromEvent(0)
                            Case 2
                                ViewState("IsFromEvent") = ArrFromEvent(0)
                                SetFocus(ArrFromEvent(1))
                        End Select
                    End If
                    ' A message raised by a button event only needs the flag reset. Otherwise the
                    ' toolbar state is wound back to PreTBAction below.
                    If ViewState("IsFromEvent") <> "True" Then
                        ' For the "C" action with a Process-type message, an "N" answer cancels.
                        ' Any other answer on a page with a child page saves the current tag and
                        ' switches PreTBAction to "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                                If strHdnErrMsgvalue = "N" Then
                                    boolCancel = True
                                Else
                                    If blnHasChildPage = True Then
                                        ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                        ViewState("PreTBAction") = "M"
                                    End If
                                End If
                            End If
                        End If
                        FnRetriveFromDs()
                        If boolCancel Then
                            ViewState("PreTBAction") = "Z"
                            ProcCancelAction()
                        Else
                            ' For screen type "V" with previous action "V", the toolbar is reset
                            ' to "Z" and that action is run again.
                            If StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                                ViewState("PreTBAction") = "Z"
                                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                                FnToolbarActions(ViewState("PreTBAction"), True)
                            End If
                        End If
                        'Warning & Exception Process at level CancelAction
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        ' Posts the restored action back to the client before FnRecModifyStatus
                        ' and FnChangeToPreTBAction run.
                        ToolTxt.Value = ViewState("PreTBAction")
                        FnRecModifyStatus(True)
                        FnChangeToPreTBAction()
                    Else
                        ViewState("IsFromEvent") = "False"
                    End If
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload

        Try
            ' Drops the page-level references and resets the blnAllowOverride and blnHasChildPage
            ' flags to False.
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing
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
            blnHasChildPage = False
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
