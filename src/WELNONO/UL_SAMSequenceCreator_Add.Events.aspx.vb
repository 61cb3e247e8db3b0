' Runs the request cycle of a data-entry page. Page_Load registers a session-timeout script and
' points users with no session user id to the login page. It then checks menu access, builds or
' restores the entry collections, the dataset, the captions and the XML schema, and writes the
' collections and dataset back to storage at its end. The button handlers run after it, and each
' first checks blnStopEvents, which Page_Load sets once it has already answered the request. State
' passes between requests through ViewState keys such as IsChildPage, IsFromPostBack, IsFromEvent
' and PreTBAction, and through Session keys prefixed with the page name. Every handler sends
' exceptions to the framework publisher and redirects to the shared error page.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.HttpServerUtility
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace WELNONO
    Partial Public Class UL_SAMSequenceCreator_Add
        Inherits System.Web.UI.Page

        Private ActionTag As String
        Private strlang As String
        Private StrRtnErrMsg As String
        Private StrXmlCaption As String
        Private StrDetXmlSchema As String
        Private dsFlds As DataSet
        ''' <summary>
        ''' Cleared to Nothing in Page_Unload.
        ''' </summary>
        Private ColnEntVar() As Collection
        ''' <summary>
        ''' Compared with "V" in btnHdnErrMsg_ServerClick, together with ViewState("PreTBAction"),
        ''' to pick the reset-to-"Z" branch.
        ''' </summary>
        Private StrScrType As String
        ''' <summary>
        ''' Restored from ViewState("IsChildPage") on postbacks. It decides whether BtnParent is
        ''' shown, whether first load rebuilds the dataset from session variables, and whether
        ''' btnHdnErrMsg_ServerClick sets BtnTriggered to "BtnUp".
        ''' </summary>
        Private IsChildPage As Boolean

#Region "Structures"


#End Region

        ''' <summary>
        ''' Page Load event is used for generating the Javascript for the session timeout. 
        ''' The session timout interval is read from the web.config file.
        ''' </summary>
        ''' <remarks></remarks>
        Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            Dim stript As String
            Dim StrMnuValid As String()
            Dim strPageElementSecurity As String
            Dim objDocument As System.Xml.XmlDocument
            Dim strJhi As String
            Try
                ' Session.Timeout is in minutes and setTimeout takes milliseconds, so the value is
                ' scaled by 60 * 1000. For example, a 20 minute timeout becomes 1200000.
                stript = "<script language=javascript>" & _
                           " window.setTimeout('FnSessionEnded()'," & _
                           Session.Timeout * 60 * 1000 & ")</script>"
                RegisterStartupScript("SessionExp", stript)

                ' A missing session value also matches, because VB compares Nothing as equal to an
                ' empty string.
                If Session("evUsrId") = "" Then
                    strPageElementSecurity = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                    RegisterStartupScript("Login", strPageElementSecurity)
                    ' The handlers below run later in this same request, so the flag makes each of
                    ' them exit at once instead of acting for a user who has no session.
                    blnStopEvents = True
                    Exit Sub
                End If

                ' Only the first load decides whether the page is a child page. Postbacks reuse
                ' the answer kept in ViewState.
                If Not IsPostBack Then
                    'Verify and setting the Parent/Child status of the Page
                    FnVerifyChildPage()

                    'Initilising the potential session variable used in this page 
                    FnInitScrSessions()
                Else
                    IsChildPage = CBool(Me.ViewState("IsChildPage"))
                End If
                'To populate this into the Object.
                Session("UNQID") = Session.SessionID

                ' The menu check gets the session id, the user, branch and job role, the first
                ' value held in HdnPageQryStrVal, and a timestamp made of the date in
                ' Global_asax.DateFormat, two spaces and the time of day.
                StrMnuValid = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

                ' Any first element other than "-1" is handled as a failed check, and the second
                ' element carries the message to show.
                If (Not StrMnuValid(0) = "-1") Then
                    ' The first failed check shows the message page and marks IsFromPostBack. If a
                    ' later request fails again while the mark is still set, ProcBtnUp runs
                    ' instead of a second message.
                    If Me.ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        blnStopEvents = True
                        Exit Sub
                    End If
                    Me.ViewState("IsFromPostBack") = "True"

                    StrRtnErrMsg = StrMnuValid(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If

                'Raising Timer event
                'To check whether it is new event or else user try to open the same event.
                If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                    ' The screen type is copied from Session into ViewState and the session value
                    ' is blanked. A later load therefore does not pick up the same menu selection
                    ' again.
                    Me.ViewState("ScrType") = Trim(Session("evScrType"))
                    Session("evScrType") = ""
                    'Initilaising the Screen Type select from menu and Timer in the Hidden.Vlaue
                    HdnScrType.Value = Trim(Me.ViewState("ScrType"))
                End If

                'Populating the Entry List Collection For Every PostBack
                GetEntColFrmStorage()
                ProcRefreshSessions()
                If Not Page.IsPostBack Then
                    'IF Child Page is set, Parent Button may be disabled. 
                    If Not IsChildPage Then
                        'Parent Button is disabled. 
                        BtnParent.Visible = False
                    End If
                    'Close button is disabled. 
                    BtnClose.Visible = False
                    ' A new dataset and new entry variables are built only when the operation tag
                    ' does not start with "V". Otherwise the dataset kept in session is reused.
                    If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        FnInitDataset()
                        'Initilaising the Entry Variables and Screen Controls Value.
                        procInitEntVar()
                    Else
                        GetDsfldsFrmSession()
                    End If
                    'Assigning the appropriate Values from the Entry Variables to Screen Controls
                    ProcAsgnEntValues()
                    ' The caption XML is loaded into a document so ProcAsgnValToCaptn can change
                    ' it. It is then serialised again and kept both on objOMan and in ViewState,
                    ' so postbacks can restore it without rebuilding.
                    StrXmlCaption = FnXMLforCaption()
                    objDocument = New System.Xml.XmlDocument()
                    objDocument.LoadXml(StrXmlCaption)
                    ProcAsgnValToCaptn(objDocument)
                    StrXmlCaption = objDocument.InnerXml
                    objOMan.ScrXmlCaption = StrXmlCaption
                    Me.ViewState("StrXmlCaption") = StrXmlCaption
                    ' The schema is taken from the dataset just prepared and is kept the same way
                    ' as the captions for use on postbacks.
                    StrDetXmlSchema = dsFlds.GetXmlSchema
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema

                    objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ProcViewPgOpenAction()
                    End If

                    ' BtnTriggered is set by BtnParent_ServerClick or btnHdnErrMsg_ServerClick in
                    ' an earlier request. It is removed before acting so that it takes effect only
                    ' once.
                    If Not Session("BtnTriggered") Is Nothing Then
                        If Session("BtnTriggered") = "btnGetIt" Then
                            'Cleaning the Buttontriggered variable for making other operation in this page.
                            Session.Remove("BtnTriggered")
                            FnGetItAction()

                        ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                            'Cleaning the Buttontriggered variable for making other operation in this page.
                            Session.Remove("BtnTriggered")
                            'Removing the Parent IDs for new event
                            Session.Remove("PrntIDs")
                            ' The parent toolbar action is stored under a key prefixed with the
                            ' page name, the second value of HdnPageQryStrVal. If it is empty, the
                            ' Return also skips the storage writes at the end of Page_Load.
                            strJhi = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                            If Not strJhi = "" Then
                                FnChangeColValues("evOprtnTag", strJhi, False)
                                'Initilaising the Entry Variables and Screen Controls Value.
                                GetEntColFrmStorage()
                                GetDsfldsFrmSession()
                                ' The page-prefixed dataset is staged in Session("Dsflds") so it
                                ' can be read back into dsFlds after the task run and the toolbar
                                ' replay, and the temporary key is then removed. The read has to
                                ' come before the removal.
                                Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")

                                FnExecuteTask(False)
                                FnRetriveFromDs()
                                ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                                FnToolbarActions(ToolTxt.Value, True)
                                dsFlds = Session("Dsflds")
                                Session.Remove("Dsflds")
                                FnRetriveFromDs()
                            Else
                                Return
                            End If
                        End If
                    End If

                    'Initilising the entered value at the first time in the session object for ,
                    'if user try to open the same task multiple times.
                    If Not Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ' Child pages show BtnParent and rebuild the dataset from session
                        ' variables. Parent pages show BtnClose and cancel when the toolbar code
                        ' is "Z" or empty.
                        If IsChildPage Then
                            BtnParent.Visible = True
                            FnInitDataset()
                            FnRetSessionVar()
                        Else
                            BtnClose.Visible = True
                            If ToolTxt.Value = "Z" Or (ToolTxt.Value = "") Then
                                ProcCancelAction()
                            End If
                        End If
                        'Returning the Pagewise Initialising function results
                        Dim objResult As Object
                        objResult = FnPageInitFuncs()
                        ' The page init functions signal success with "-1". Any other result shows
                        ' the message page for the operation tag's first letter and sets
                        ' IsFromPostBack, which sends the next btnHdnErrMsg_ServerClick into its
                        ' ProcBtnUp branch.
                        If objResult <> "-1" Then
                            Me.ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub
                        End If

                        FnRetriveFromDs()

                        ' The current toolbar code is put in front of the earlier value. For
                        ' example, "A" and "X" give "A#X".
                        HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                        ' The task group of the first load is kept as the default.
                        Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                    End If
                Else
                    ' On postbacks the captions and schema come back from ViewState instead of
                    ' being rebuilt, and the collections and dataset are read from storage again.
                    StrDetXmlSchema = Me.ViewState("StrDetXmlSchema")
                    StrXmlCaption = Me.ViewState("StrXmlCaption")
                    objOMan.ScrXmlCaption = StrXmlCaption
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    GetEntColFrmStorage()
                    GetDsfldsFrmSession()
                End If

                ' Every path that reaches this point stores the current entry collection and
                ' dataset, so the next request finds them.
                AsgnEntColintoStorage()
                AsgnDsfldsintoSession()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub


#Region "Page Events"

        ''' <summary>
        ''' PreRender of the Page. 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
            Dim stScriptval As String
            Dim strPgName As String

            Try
                'Initilaising the Page Name from the Querystring to the local variable
                strPgName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                'Cleaning up the redundant values from the Session
                If Not IsPostBack Then
                    ' Page_Load has already used these page-prefixed keys on first load, so they
                    ' are removed here and a later first load does not act on them again.
                    If Not Session(strPgName & "PrntTlBarAXN") Is Nothing Then
                        Session.Remove(strPgName & "PrntTlBarAXN")
                    End If
                    If Not Session(strPgName & "CALLED") Is Nothing Then
                        Session.Remove(strPgName & "CALLED")
                    End If
                End If

                ' The check stops a second run when an "ExecuteTask" startup script has already
                ' been registered earlier in this request.
                If Not IsStartupScriptRegistered("ExecuteTask") Then
                    FnExecuteTask(True)
                End If

                'Registering the OMTask List
                If Me.ViewState("OMTaskGroup") <> Nothing Then
                    ' The task group kept in ViewState is registered again on every render where
                    ' it is set.
                    ProcRegStartOMTask(Me.ViewState("OMTaskGroup"), False)
                End If

                'Running the End Script when this page is Finised loading
                stScriptval = "<script language=JavaScript>"
                ' The call to fnOnProcessEnd is registered under its own key as the end script of
                ' every render that gets this far.
                stScriptval = stScriptval & "fnOnProcessEnd();<"
                stScriptval = stScriptval & "/script>"
                RegisterStartupScript("OnProcessEnd", stScriptval)

            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        ''' <summary>
        ''' Clicking the Tool Bar fires automatically the Server Click Of the Hidden Button.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ' The toolbar code is trimmed before dispatch. False is passed, unlike the replays
                ' in Page_Load and the error handler, which pass True.
                FnToolbarActions(ToolTxt.Value.Trim, False)
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        ''' <summary>
        ''' BtnUP: Click of the btnUp button returns the values to the Parent for the same Linked Hidden field.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
            If blnStopEvents Then Exit Sub
            Dim objResult As Object
            Dim stMessage As String
            Try
                btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
                ' The event functions signal success with "-1". On any other result, IsFromEvent
                ' records "True" plus the control name, which btnHdnErrMsg_ServerClick later
                ' splits to restore focus.
                objResult = FnUIEventRtnFuncs("btnHidden", "ServerClick")
                If objResult <> "-1" Then
                    Me.ViewState("IsFromEvent") = "True#btnHidden"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)

                    FnGetOMTaskGroup(dsFlds)
                    Exit Sub
                End If
                ' On success the fields are refreshed from the dataset and the session values are
                ' taken from the task manager.
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()

                ' A non-empty evOMSplValue is registered as a startup script exactly as it stands,
                ' under the key "btnHidden".
                If Not FnRtnColValue("evOMSplValue") = "" Then
                    stMessage = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", stMessage)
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
                ' An error flag of "1" sets both toolbar fields to "Z" and goes back to the
                ' previous toolbar action instead of running the requested one.
                If Me.HdnErrMsgvalue.Value = "1" Then
                    ToolTxt.Value = "Z"
                    PrevToolTxt.Value = "Z"
                    FnChangeToPreTBAction()
                Else
                    FnGHUToolBarAction(ToolTxt.Value.Trim, False)
                End If
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
        ''' <summary>
        ''' BtnParent: Click of the btnParent button returns the values to the Parent for the configured controls into the 
        ''' page of  lnkedPageName.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ' ProcBtnUp runs first, and the flag set afterwards is read by Page_Load on the
                ' next first load.
                ProcBtnUp()
                Session("BtnTriggered") = "BtnParent"
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
        ''' <summary>
        ''' BtnClose: Click of the btnClose button close the current page.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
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
        ''' <summary>
        ''' btnGetIt: Fetches the data for the primary key(s) entered by the user.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                FnGetIt()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub
        ''' <summary>
        ''' btnHdnErrMsg_ServerClick event Is used To trace the user event Errors
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        '''
        Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
            If blnStopEvents Then Exit Sub
            Dim boolReturn As Boolean
            Dim ErrMsg As String
            Dim StrProcName As String
            Dim strArr() As String
            Try
                boolReturn = False
                ' The hidden field carries the user's answer to the message, and the code checks
                ' it for "Y" and "N".
                ErrMsg = HdnErrMsgvalue.Value

                'Adding the Breaking Rule check for the Allowing the Exception Errors 
                'to be overrided, while the user try again the same action.
                If ErrMsg = "Y" And FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                    blnAllowOverride = True
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    FnToolbarActions(ToolTxt.Value.Trim, True)
                    HdnErrMsgvalue.Value = ""
                    Exit Sub
                End If

                ' This branch follows the failed checks in Page_Load. It goes back to the parent,
                ' clears the mark, and drops this page's stored entry collection and dataset.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    If IsChildPage Then
                        Session("BtnTriggered") = "BtnUp"
                    End If
                    Me.ViewState("IsFromPostBack") = "False"

                    StrProcName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                    Session(StrProcName & "EntColl") = Nothing
                    Session(StrProcName & "Dsflds") = Nothing
                    Exit Sub
                End If

                If Not IsNothing(Me.ViewState("IsFromEvent")) Then
                    ' For example, "True#btnHidden" splits into two parts: the flag becomes "True"
                    ' and focus moves to btnHidden, so the else branch below resets it to "False".
                    ' A value with three or more parts is left unchanged.
                    strArr = Me.ViewState("IsFromEvent").Split("#")
                    Select Case strArr.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = strArr(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = strArr(0)
                            Me.SetFocus(strArr(1))
                        Case Else

                    End Select
                End If

                If Me.ViewState("IsFromEvent") <> "True" Then
                    ' A "Process" message after toolbar code "C" is handled here. An "N" answer
                    ' leads to a cancel, and other answers on a page with a child page save the
                    ' operation tag and set PreTBAction to "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If ErrMsg = "N" Then
                                boolReturn = True
                            Else
                                If blnHasChildPage Then
                                    Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    Me.ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If
                    End If

                    FnRetriveFromDs()
                    ' A cancel sets PreTBAction to "Z" first, so the lines below also restore "Z"
                    ' as the operation tag and toolbar code.
                    If boolReturn Then
                        Me.ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And Me.ViewState("PreTBAction") = "V" Then
                        Me.ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                        FnToolbarActions(Me.ViewState("PreTBAction"), True)
                    End If

                    ' The operation tag and the toolbar code both take the previous action, so the
                    ' page returns to the state it was in before the failed action.
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)
                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    'Function call for making the RecModify status is True, when exit from the error message.
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()
                Else
                    ' When the message came from an event, only the flag is reset and the previous
                    ' action is not restored.
                    Me.ViewState("IsFromEvent") = "False"
                End If
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        ''' <summary>
        ''' Unload event of the Form for disposing of the Variables initilised in this Form
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
            Try
                ' Fields shared across the partial class are cleared at the end of every request.
                ' Resetting blnAllowOverride keeps an override from carrying into a later request.
                ActionTag = Nothing
                objErr = Nothing
                objTdll = Nothing
                objUIFunctions = Nothing
                StrSeperator = Nothing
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
                objOMan = Nothing
                IsChildPage = False
                blnHasChildPage = False
                StrOpenPageName = Nothing
                StrAddPageName = Nothing
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region
        ''' <summary>
        ''' These controls are declared WithEvents so that the Handles clauses above can bind to
        ''' their server clicks.
        ''' </summary>
        Protected WithEvents BtnParent As HtmlControls.HtmlInputButton
        Protected WithEvents BtnClose As HtmlControls.HtmlInputButton
        Protected WithEvents btnGetIt As HtmlControls.HtmlInputButton
        ''' <summary>
        ''' Values are read from this field by position through FnRetPageHdnVal. The second value is
        ''' the page name used as the prefix for session keys.
        ''' </summary>
        Protected WithEvents HdnPageQryStrVal As HtmlControls.HtmlInputHidden
        Protected WithEvents HdnScrType As HtmlControls.HtmlInputHidden
        Protected WithEvents HdnErrMsgvalue As HtmlControls.HtmlInputHidden
        ''' <summary>
        ''' Holds the current toolbar code. A value of "Z" or an empty value leads to a cancel on
        ''' the first load of a parent page.
        ''' </summary>
        Protected WithEvents ToolTxt As HtmlControls.HtmlInputHidden
        Protected WithEvents PrevToolTxt As HtmlControls.HtmlInputHidden
        Protected WithEvents HdnDynTlBrChange As HtmlControls.HtmlInputHidden
        Protected WithEvents btnHidden As HtmlControls.HtmlInputButton
    End Class
End Namespace
