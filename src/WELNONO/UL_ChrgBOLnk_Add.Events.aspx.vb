' Runs the request lifecycle and button events of an ASP.NET page that works on a dataset and an
' entity collection. Page_Load first checks the session user and menu access, and sets
' blnStopEvents when the button handlers must do nothing. On a first request it builds the
' dataset, the caption XML and the schema, and keeps them in ViewState. A postback restores them
' from ViewState instead. Session keys prefixed with a value read from HdnPageQryStrVal carry the
' toolbar action and the dataset between this page and its parent or child pages. Every handler
' reports an exception by publishing it, storing a message in Session("TTErrMsg") and redirecting
' to the error page.
Option Strict Off
Option Explicit On

Imports System.Web.UI
Imports TTSelector
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.HttpServerUtility
Imports System.Web.UI.Page
Imports System.Xml
Imports System.Threading
Imports WELNONO.SAM
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTAuditTrail

Namespace WELNONO
Partial Public Class UL_ChrgBOLnk_Add
    Inherits System.Web.UI.Page

#Region " Variables / Object Declarations "
#End Region

#Region " Global Variables "
#End Region

#Region " Controls "
#End Region

    ''' <summary>
    ''' ASP.NET raises Load before postback control events, so this flag is how an early exit in
    ''' Page_Load reaches the handlers, and each handler tests it first. A new page instance is
    ''' built for each request, so the flag starts False every time.
    ''' </summary>
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
#Region " Page Load Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load "
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Dim SessionExpMsg As String
            Dim StrScript As String
            Dim validate As String()  ' validate the user
            Dim VsXmlNd As Xml.XmlDocument
            Dim objCaptn As XmlNode

            ' Session.Timeout is in minutes, so it is turned into milliseconds for setTimeout: a
            ' 20 minute timeout gives 20 * 60 * 1000 = 1,200,000.
            SessionExpMsg = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"

            RegisterStartupScript("SessionExp", SessionExpMsg)

            ' With Option Strict Off, a missing session value compares equal to "", so a session
            ' that has lost the user id also falls into this branch.
            If Session("evUsrId") = "" Then
                StrScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrScript)
                blnStopEvents = True
                Exit Sub
            End If

            '#IS CHILD PAGE OR NOT
            If Not IsPostBack Then
                FnVerifyChildPage()
                FnInitScrSessions()
            Else
                ' On a postback the child-page status is taken from ViewState, not worked out
                ' again.
                IsChildPage = CBool(ViewState("IsChildPage"))
            End If

            Session("UNQID") = Session.SessionID

            ' The call returns a string array. Element 0 equal to "-1" lets the page go on, and
            ' element 1 holds the message for the failure path below.
            validate = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            If validate(0) <> "-1" Then
                ' The first failed check marks IsFromPostBack and shows the message page. On a
                ' later request with the mark still set, ProcBtnUp runs instead. Both paths stop
                ' the button handlers.
                If ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = validate(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If

            ' The screen type is moved from Session into ViewState and the session value is
            ' blanked, so only the next page to load picks it up.
            If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            GetEntColFrmStorage()
            ProcRefreshSessions()
            If Not IsPostBack Then

                '#See if it is a Child Page
                If Not IsChildPage Then
                    BtnParent.Visible = False
                End If

                BtnClose.Visible = False
                ' A first character of "V" in evOprtnTag means view mode: the dataset is read back
                ' from the session, not built fresh.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()
                    procInitEntVar()

                Else
                    GetDsfldsFrmSession()
                End If
                ProcAsgnEntValues()
                ' The caption XML is loaded into an XmlDocument so ProcAsgnValToCaptn can change
                ' nodes, then turned back into a string.
                StrXmlCaption = FnXMLforCaption()
                VsXmlNd = New Xml.XmlDocument
                VsXmlNd.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(VsXmlNd)
                StrXmlCaption = VsXmlNd.InnerXml
                objOMan.ScrXmlCaption = StrXmlCaption  ''#Properties.
                ' The caption and the dataset schema are kept in ViewState so a postback can
                ' restore them into objOMan without rebuilding them.
                ViewState("StrXmlCaption") = StrXmlCaption
                StrDetXmlSchema = dsFlds.GetXmlSchema()
                objOMan.ScrXmlSchema = StrDetXmlSchema  ''#Properties.
                ViewState("StrDetXmlSchema") = StrDetXmlSchema
                ' The audit entry is written only on a first load, not on postbacks.
                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If

                '#If Get It Button is Clicked
                If Not (Session("BtnTriggered") Is Nothing) Then
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                        '#If Up or Parent Button Is Clicked, The Fields Values Were to be Retrieved from the Session
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered")
                        Session.Remove("PrntIDs")
                        Dim TButtonTag As String
                        TButtonTag = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        ' With no saved toolbar action the method returns here, before the entity
                        ' collection and dataset are written back at the end of Page_Load.
                        If TButtonTag = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", TButtonTag, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' The saved dataset is parked under the plain "Dsflds" key while the task
                        ' and toolbar action run. It is then put back into dsFlds and the key is
                        ' removed, so the fields shown come from the saved copy.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                        FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = CType(Session("Dsflds"), DataSet)
                        Session.Remove("Dsflds")
                        FnRetriveFromDs()

                    End If
                End If

                Dim RtnArrMsg As Object

                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    If IsChildPage Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()  '#Retrieve the Session Items
                    Else
                        BtnClose.Visible = True
                        ' A top-level page with no toolbar action, or with "Z", is put into the
                        ' cancelled state before the init functions run.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ProcCancelAction()
                        End If
                    End If
                    ' The init functions return "-1" on success. Any other result shows the
                    ' message page for the current operation and stops the load.
                    RtnArrMsg = FnPageInitFuncs()
                    If RtnArrMsg <> "-1" Then
                        ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If
                    FnRetriveFromDs()

                    ' The current toolbar value is put in front with a "#" separator: "A" and an
                    ' existing "X" give "A#X".
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value

                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If
            Else
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")
                objOMan.ScrXmlCaption = StrXmlCaption  ''#Properties.
                objOMan.ScrXmlSchema = StrDetXmlSchema  ''#Properties.
                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            ' Every path that reaches this point stores the entity collection and dataset, so the
            ' next request's GetEntColFrmStorage and GetDsfldsFrmSession find the current state.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()
        Catch objBOErr As Exception
            ' All handlers here share this pattern: publish the exception, store a message built
            ' from Err and the language, then redirect to the error page.
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region " Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender "
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        ' Regisering OMTASK & Client script for Disabling Buttons when Page Level Post Back
        Try
            Dim Script As String
            Dim HdnValue As String
            ' The second part of the hidden query-string value prefixes this page's session keys.
            HdnValue = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On a first render the parent toolbar action and the CALLED marker are cleared.
            ' Page_Load has already read PrntTlBarAXN by this point, so the values affect only one
            ' request.
            If Not IsPostBack Then
                If Not Session(HdnValue & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(HdnValue & "PrntTlBarAXN")
                End If
                If Not Session(HdnValue & "CALLED") Is Nothing Then
                    Session.Remove(HdnValue & "CALLED")
                End If
            End If

            ' FnExecuteTask(True) runs only when no ExecuteTask startup script is registered yet
            ' in this request.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If
            ' The task group kept in ViewState is registered again on every render while it is
            ' set.
            If ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            Script = "<script language=JavaScript>"
            Script = Script + "fnOnProcessEnd();<"
            Script = Script & "/script>"
            ' Registered on every render, after the task scripts above.
            RegisterStartupScript("OnProcessEnd", Script)
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Toolbar Action Routine Private Sub btnToolHidden_ServerClick "

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "  ButtonHidden server click Private Sub btnHidden_ServerClick "
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' The attribute is added on each click that reaches this handler.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim RtnArrMsg As Object
            ' A result other than "-1" shows the message page. IsFromEvent is set to
            ' "True#btnHidden" so btnHdnErrMsg_ServerClick can later split it and put focus back
            ' on btnHidden.
            RtnArrMsg = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            If RtnArrMsg <> "-1" Then
                ViewState("IsFromEvent") = "True" & "#" & "btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A non-empty evOMSplValue is registered as a startup script under the key
                ' "btnHidden".
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim StrSplScript As String
                    StrSplScript = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", StrSplScript)
                End If
            End If
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Private Sub btnGHUHidden_ServerClick"

    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' A value of "1" resets both the current and previous toolbar values to "Z" before the
            ' previous action is restored. Any other value runs the toolbar action normally.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If

        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region

#Region "Button Up Private Sub BtnParent_ServerClick"

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' The flag is read on the next first load of the page, which restores fields from the
            ' session.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Close Button Click Private Sub BtnClose_ServerClick"

    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

#Region "Get It Private Sub btnGetIt_ServerClick"

    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Runs when the user answers a message shown by FnShowMsgPage. It handles three cases: an
    ''' allowed override, a return from a failed access check, and a return to the previous toolbar
    ''' action.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        If blnStopEvents Then Exit Sub

        Dim blnIsContinue As Boolean
        Dim StrHdnVal As String
        Dim StrPageId As String
        Dim strArr2 As String()
        Try
            blnIsContinue = False
            StrHdnVal = HdnErrMsgvalue.Value

            ' A "Y" answer to a message of type BRExceptions sets blnAllowOverride, restores the
            ' previous operation and runs the toolbar action again.
            If (StrHdnVal = "Y") And FnIsMsgTypeExist(CStr(UCase(ViewState("StrRtnErrMsg"))), UCase("BRExceptions")) Then
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                StrPageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(StrPageId & "EntColl") = Nothing
                Session(StrPageId & "Dsflds") = Nothing
                Exit Sub
            Else
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    ' Split turns "True#btnHidden" into "True" and "btnHidden": the flag keeps
                    ' "True" and focus goes to btnHidden. Longer results leave the value as it is.
                    strArr2 = ViewState("IsFromEvent").Split("#")
                    Select Case strArr2.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = strArr2(0)
                        Case 2
                            ViewState("IsFromEvent") = strArr2(0)
                            SetFocus(strArr2(1))
                    End Select
                End If

                If ViewState("IsFromEvent") <> "True" Then
                    ' For toolbar "C" with a Process message, "N" continues into cancel.
                    ' Otherwise, when the page has a child page, the operation tag is saved and
                    ' the previous action becomes "M".
                    If ToolTxt.Value = "C" Then

                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If StrHdnVal = "N" Then
                                blnIsContinue = True
                            ElseIf blnHasChildPage Then
                                '#If This Property has a Child Page then we alter the OPRN TYPE
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    If blnIsContinue Then
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' Whatever branch ran, the operation tag and toolbar value are set to
                    ' PreTBAction before the previous action is restored.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    ToolTxt.Value = ViewState("PreTBAction")
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' A message raised by a button event needs no toolbar change, so only the flag
                    ' is cleared.
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch objBOErr As Exception
            ExceptionManager.Publish(objBOErr)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objBOErr)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    ''' <summary>
    ''' Releases the page's references after the response. Boolean fields set to Nothing become
    ''' False.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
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
        Catch objException As Exception
            ExceptionManager.Publish(objException)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, objException)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

End Class
End Namespace
