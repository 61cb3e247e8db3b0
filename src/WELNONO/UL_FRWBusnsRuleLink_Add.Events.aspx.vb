Imports System.Web.UI
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTAuditTrail.DAL_AuditTrial
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTDeveloper.StrManip
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.DAL_WELNONO
Imports WELNONO.SAM
Imports WELNONO.SAM.OM

Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page

#Region "Members"

#End Region

#Region "MISC"

#Region "Page Events"
    '--Procedure calls all the functions which are needed for page level
    '--gets all the sesssions and initializes the source
    '--------- Page events begin -----
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try 'line to handle session expired
            Dim StrScript As String
            Dim arrMnuAction() As String
            Dim StrToken As String
            Dim DOM As System.Xml.XmlDocument=Nothing
            Dim ResultValue As Object

            ' Session.Timeout is in minutes and setTimeout takes milliseconds, so a 20-minute
            ' timeout gives 20 * 60 * 1000 = 1,200,000. The timer is registered before the login
            ' check, so every response carries it.
            StrScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & (Session.Timeout * 60 * 1000) & ")</script>"
            RegisterStartupScript("SessionExp", StrScript)

            ' A missing or empty user id means no login on this session. The browser is sent to
            ' the login page, and the page stops before any security check or storage update.
            If Session("evUsrId") = "" Then
                StrToken = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrToken)
                blnStopEvents = True
                Exit Sub
            End If
            If Not IsPostBack Then
                FnVerifyChildPage() 'Call the "verifychildpage" function to varify whether the Requested page is childpage

                FnInitScrSessions() 'Call the "Initialize the Session variables set in the workflow" function to intialize all the  session variables. 
            Else
                ' IsChildPage is worked out only on the first load. Postbacks read it back from
                ' ViewState, so it must be stored there by the first-load path.
                IsChildPage = ViewState("IsChildPage")
            End If

            ' The security lookup is keyed by the session id, so UNQID is refreshed on every
            ' request before FuncisMnuValid runs.
            Session("UNQID") = Session.SessionID       'Session("UNQID") variable and the value is required for security check and other details are stores in SecurityTable.
            ' Element 0 is "-1" when the menu is allowed. Any other value is a refusal, and
            ' element 1 then holds the message to show.
            arrMnuAction = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)
            'Call the "Security" class and to the varify the user security for the given information for corresponding user.
            '-----In this function for given information user role is varified, summary will search and case management role is varified and user branch authorization is varified
            '-----all this info is passed as a parameters
            If Not arrMnuAction(0) = "-1" Then
                ' The first refusal shows the message and sets IsFromPostBack. A refusal arriving
                ' while that flag is set goes up to the parent instead of showing the message
                ' again. Both paths leave before the entity collection and dataset are written
                ' back.
                If ViewState("IsFromPostBack") = "True" Then ProcBtnUp() : blnStopEvents = True : Exit Sub
                ViewState("IsFromPostBack") = "True"
                StrRtnErrMsg = arrMnuAction(1)     'Set the error message to the display string for the given user
                FnShowMsgPage("PB", False)         'Calls the "funcshowmsgpage" function to show the error message in page banner error page.
                blnStopEvents = True
                Exit Sub
            End If

            ' evScrType is consumed once. It is copied to ViewState and the hidden field, then
            ' cleared so the next page opened in this session does not inherit it.
            If Session("evScrType") <> Nothing And Not Trim(Session("evScrType")) = "" Then
                ViewState("ScrType") = Trim(Session("evScrType"))
                Session("evScrType") = ""
                HdnScrType.Value = Trim(ViewState("ScrType"))
            End If
            GetEntColFrmStorage()           'Get the Entity Coll from Storage and Maintain it in the Session.
            ProcRefreshSessions()           'Refresh all the required sessions 
            If Not Page.IsPostBack Then  'First time page load only we need to call the page shipped initialization part of the code

                ' Both buttons start hidden. Later, only BtnParent is shown for a child page and
                ' only BtnClose for a top-level page.
                If Not IsChildPage Then BtnParent.Visible = False
                BtnClose.Visible = False

                ' Operation tags starting with "V" are view requests. They reuse the dataset
                ' already held in session instead of building a fresh one.
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    FnInitDataset()      'Call the "initialize Dataset to Database" function where the code is maintained for the given screen.
                    procInitEntVar()                   'Call the "Initialize Entvar" procedure to Initializes the Entity Variable
                Else
                    GetDsfldsFrmSession()
                End If

                ProcAsgnEntValues()

                StrXmlCaption = FnXMLforCaption()

                ' The caption XML is parsed so values can be put into it, then serialised back.
                ' Postbacks skip this block and read caption and schema from ViewState instead.
                DOM = New System.Xml.XmlDocument
                DOM.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(DOM)
                StrXmlCaption = DOM.InnerXml

                objOMan.ScrXmlCaption = StrXmlCaption
                ViewState("StrXmlCaption") = StrXmlCaption     'Maintain  XmlCaption in Viewstate
                'Call the "xmlcaption", "xmlschema", "xmlData schema" functions to Create an Caption, Schema and Data String respectively.

                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema '

                ViewState("StrDetXmlSchema") = StrDetXmlSchema     'Maintain XmlSchema in Viewstate

                'Call the "FuncCallFrmUIInsertAudit" function to track the user actions. It will track all the user actions for the screen where this functionality is implemented and it tracks user name, date for creating action, role code,company code, location code, 

                objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.ScrName), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                'Call the fn combo function to fill the combobox for given field to fill the combobox code and text field  which is passed as parameter. Code Type is given in common table. it gets the information based on the codetype. 

                FnFillcombo(CBOCallerType, "CT")
                FnFillcombo(CBOOperation, "OPN")

                'Call the  "funcViewPgOpenAction" to assign the required function on view action 
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then ProcViewPgOpenAction()

                'If object is not equal to nothing, we have one OM variable in the page which need to pop-up first then we need

                If Not Session("BtnTriggered") Is Nothing Then

                    ' BtnTriggered is left by the previous request (BtnParent_ServerClick or the
                    ' error-message handler). It is removed before acting so the return action
                    ' runs only once.
                    If Session("BtnTriggered") = "btnGetIt" Then
                        Session.Remove("BtnTriggered")
                        FnGetItAction()
                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                        Session.Remove("BtnTriggered") : Session.Remove("PrntIDs")

                        ' This is the toolbar action saved for this page before the child was
                        ' opened. An empty value ends Page_Load here, which also skips writing
                        ' storage back at the end.
                        Dim StrActTag As String = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.TBName) & "PrntTlBarAXN")
                        If StrActTag = "" Then Exit Sub
                        FnChangeColValues("evOprtnTag", StrActTag, False)
                        GetEntColFrmStorage()
                        GetDsfldsFrmSession()
                        ' Session("Dsflds") carries this page's saved dataset across FnExecuteTask
                        ' and the toolbar action. It is then taken back into dsFlds and removed.
                        Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.TBName) & "Dsflds")
                        FnExecuteTask(False)
                        FnRetriveFromDs()
                        ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.TBName) & "PrntTlBarAXN")
                        Call FnToolbarActions(ToolTxt.Value, True)
                        dsFlds = Session("Dsflds")
                        Session.Remove("Dsflds")
                        Call FnRetriveFromDs()

                    End If

                End If
                'Call the "funcInit Dataset" function to initializes the Dataset, it Clears the Dataset and read the schema to data set and iterate the dsfields one by one until the end of row is fields.

                'As we are using two different query string, We need to initialise the dataset based on pagelevel 
                If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then 'If Action tag is not <view> 

                    'Call the "sessretAddedit" function to initialize the session variables required for add and edit operation and these sessions are used in the validations in common and session variables are set in the business layer.
                    If IsChildPage = True Then
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' On a top-level page with no toolbar action, or with "Z", the page is
                        ' reset through the cancel action.
                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then ProcCancelAction()
                    End If 'if ichildpage then
                    'Call the  "funcPageShipInit" to initialize  the necessary function on page load
                    ResultValue = FnPageInitFuncs()
                    ' "-1" from FnPageInitFuncs means success. Any other value shows the message
                    ' page for the first letter of the operation tag, and IsFromPostBack makes the
                    ' next dismissal go up.
                    If Not ResultValue = "-1" Then ViewState("IsFromPostBack") = "True" : FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False) : Exit Sub

                    FnRetriveFromDs()
                    ' The current toolbar value is put in front of the earlier contents, with "#"
                    ' between them.
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value
                    ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                End If

            Else
                ' Postbacks restore caption and schema from ViewState, saved on the first load,
                ' because the OM object is rebuilt on every request.
                StrDetXmlSchema = ViewState("StrDetXmlSchema")
                StrXmlCaption = ViewState("StrXmlCaption")

                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema

                GetEntColFrmStorage()
                GetDsfldsFrmSession()
            End If
            'Call the Procedure to Procedure transfers value from HTML control to Entity Variable Objects and also validates the entity variable objects
            AsgnEntColintoStorage()
            'Puts Updated Dataset into Session Variable
            AsgnDsfldsintoSession()
        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            ' The message goes into session because the redirect starts a new request on the error
            ' page.
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '--Procedure calls the execute task function to control all the necessary events 
    '--Page prerender event
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PreRender
        Dim StrScript As String
        Dim PageId As String
        Try 'line to handle page level exception
            PageId = FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.TBName)
            ' Page_Load has already used these page-specific entries, keyed by TBName, during the
            ' return from a child. They are dropped on the first load so a later load does not
            ' replay them.
            If Not IsPostBack Then
                'Reset Page Specific Toolbar Sessions After Page Save
                If Not (Session(PageId & "PrntTlBarAXN") Is Nothing) Then Session.Remove(PageId & "PrntTlBarAXN")
                'Reset Page Specific Toolbar Called Sessions After Page Save
                If Not (Session(PageId & "CALLED") Is Nothing) Then Session.Remove(PageId & "CALLED")
            End If

            ' FnExecuteTask runs here only if no handler earlier in this request has registered
            ' the ExecuteTask script.
            If Not IsStartupScriptRegistered("ExecuteTask") Then FnExecuteTask(True)

            If Not ViewState("OMTaskGroup") = Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

            StrScript = "<script language=JavaScript>"
            StrScript += "fnOnProcessEnd();<"
            StrScript += "/script>"
            ' fnOnProcessEnd is registered on every response, including postbacks.
            RegisterStartupScript("OnProcessEnd", StrScript)
        Catch ex As Exception 'line to handle page level exception

            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Button Pack Events"

#End Region

#End Region

#Region "Event Button Section Starts Here---------"
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception

            FnToolbarActions(ToolTxt.Value.Trim, False)

        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '--------------Toolbar Button Server Event To Fire the Action on Button Click--
    'Call the "Server event OF FIRE BUTTON" ACTIONS on change events of control and it calls the fuction and command lines.
    'It returns the focus set by the ENTITY VAR definitions
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        If blnStopEvents Then Exit Sub

        Dim StrEvVarFnRes As Object
        Dim StrScript As String
        Try 'line to handle page level exception

            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")

            StrEvVarFnRes = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            ' "-1" means the event functions succeeded. Otherwise the message is shown and
            ' "True#btnHidden" is stored so the message handler can put focus back on btnHidden.
            If Not StrEvVarFnRes = "-1" Then
                ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
                Exit Sub
            End If
            FnRetriveFromDs()
            Call FnAssgnSessValFrmOM()
            ' evOMSplValue holds script text that is registered on the page exactly as stored.
            If Not FnRtnColValue("evOMSplValue") = "" Then
                StrScript = FnRtnColValue("evOMSplValue")
                RegisterStartupScript("btnHidden", StrScript)
            End If

        Catch ex As Exception 'line to handle page level exception

            'Page level error
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception
            ' A value of "1" means the message was dismissed. The toolbar returns to "Z" instead
            ' of running the get/update action.
            If HdnErrMsgvalue.Value = "1" Then
                ToolTxt.Value = "Z" : PrevToolTxt.Value = "Z" : FnChangeToPreTBAction()
            Else
                'Call the gh and update fuction. It implments the Get function by checking the DB and UPDATE function Called based on the Action. and data is inserter in DB based  on Xml Data which is loaded is XmlData String. This function is called when the action is lock.  get is not allowed due toconcurency and update prevent dual update
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If


        Catch ex As Exception 'line to handle page level exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    '--Procedure calls the "BtnUp_Click" Event and it goes to the initial of the parent page and checks the session variable and it sets the parent ID can go this with  Th -face
    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception
            ProcBtnUp()
            ' The flag is set after ProcBtnUp so that the parent page's first load (Page_Load)
            ' picks it up and restores its saved toolbar action.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    'Call the function FnBtnClose it checks out the lock and closes the childpage and it restores the state of the parent page
    Private Sub BtnClose_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception
            ProcBtnClose()
        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    'Call the function from business layer to fetch the corresponding xmlData string based  on primary key
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception
            FnGetIt()
        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
    'It calls the correction action by calling the pretbaction and checks for the override variable and the BRExceptions messages which are present in the collection.
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        If blnStopEvents Then Exit Sub
        Try 'line to handle page level exception
            Dim StrFlag As Boolean
            Dim StrErrVal As String
            Dim StrErrMsgSubStr() As String
            StrFlag = False
            StrErrVal = HdnErrMsgvalue.Value
            '-- Error Message Type Mngt Begins Here
            If StrErrVal = "Y" And Me.FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                ' A Boolean set from 1 is True.
                blnAllowOverride = 1
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)  'Modify the evOprtnTag value with PreTbAction value 
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = "" 'Emty the HdnErrMsgvalue Value

            ElseIf Me.ViewState("IsFromPostBack") = "True" Then
                ' This path follows a refused or failed page load. The page goes up, and this
                ' page's entity collection and dataset are dropped from session so the next load
                ' builds them again.
                ProcBtnUp()
                If IsChildPage Then Session("BtnTriggered") = "BtnUp"
                Me.ViewState("IsFromPostBack") = "False"
                'REMOVE ALL SESSIONS
                Dim strPageTB As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, SESS.TBName)
                Session(strPageTB & "EntColl") = Nothing
                Session(strPageTB & "Dsflds") = Nothing
                Exit Sub

            ElseIf Not IsNothing(Me.ViewState("IsFromEvent")) Then

                '-- Check whether the Method was Called from Event or Not "IsFromEvent"
                Dim StrFn() As String = Me.ViewState("IsFromEvent").Split("#")
                Select Case StrFn.Length
                    Case 0
                        Me.ViewState("IsFromEvent") = "False"
                    Case 1
                        Me.ViewState("IsFromEvent") = StrFn(0)
                    Case 2
                        Me.ViewState("IsFromEvent") = StrFn(0)
                        SetFocus(StrFn(1))
                End Select

            End If

            If Not Me.ViewState("IsFromEvent") = "True" Then
                ' For the "C" action with a Process message, "N" (the OK click) cancels the
                ' record. Any other answer on a page with a child keeps the current tag and
                ' switches back to "M".
                If ToolTxt.Value = "C" Then
                    If Me.FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If StrErrVal = "N" Then 'Error Message OK Click
                            StrFlag = True
                        Else
                            If blnHasChildPage Then
                                Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                Me.ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                End If

                FnRetriveFromDs()
                If StrFlag Then
                    Me.ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                    Me.ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(Me.ViewState("PreTBAction"), True)
                End If
                ' The operation tag, toolbar text and modify status all return to the action saved
                ' before the message was shown.
                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                ToolTxt.Value = Me.ViewState("PreTBAction")
                FnRecModifyStatus(True)
                FnChangeToPreTBAction()
            Else
                Me.ViewState("IsFromEvent") = "False"
            End If
        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
#End Region

#Region "Close"
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try 'line to handle page level exception

            'Set all the variables to nothing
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

        Catch ex As Exception 'line to handle page level exception

            'To handle page level exceptions
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region
End Class
End Namespace
