Imports System
Imports System.Web.HttpContext
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.IO
Imports Microsoft.VisualBasic
Imports OM = WELNONO.SAM.OM
Imports WELNONOFRW.FRW
Imports TTControl 'Control
Namespace WELNONO
    Partial Public Class UL_UserLeaveBlock_Add
        Inherits System.Web.UI.Page

#Region "# Specific Variable Declaration Area ( Do not overwrite ) #"

        '==================================================================================================
        '<Description    : 
        '                 This section contains those variables and objects which 
        '                 are  required for this page 
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '===================================================================================================

#End Region

#Region "# Page Controls #"

#End Region

#Region "# Specific Events Handling Area ( Do not overwrite ) #"

        '================================================================================================
        '<Description    : 
        '                 This list of Functions handles those events which is called on the Web Page life cycle  
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '================================================================================================
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:Do not pass literals as localized parameters", MessageId:="System.Web.UI.Control.RegisterStartupScript(System.String,System.String)")> _
        Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

            Try
                ' Session.Timeout is in minutes and setTimeout needs milliseconds. For example, a
                ' 20 minute timeout gives 20 * 60 * 1000 = 1200000 ms.
                Dim strStartupscript As String = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")</script>"
                RegisterStartupScript("SessionExp", strStartupscript)
                Dim strScript As String
                'If session is out then redirects to the login page

                If Session("evUsrId") = "" Then
                    ' The redirect is done by client script and the rest of Page_Load is skipped,
                    ' so no entity or dataset storage is written for this request.
                    strScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                    RegisterStartupScript("Login", strScript)
                    blnStopEvents = True
                    Exit Sub
                End If

                '-- Verify the page flow 

                If Not IsPostBack Then
                    'Verify whether the page is displayed as child page
                    FnVerifyChildPage()
                    'Irrespective of the PostBack defaults are got from xml  document
                    'And initialised to the respective controls
                    FnInitScrSessions()
                Else
                    'Retrieve view state values
                    IsChildPage = ViewState("IsChildPage")
                End If

                ' FuncisMnuValid and the audit entry read UNQID, so it has to be set before either
                ' runs. It is refreshed on every request.
                Session("UNQID") = Session.SessionID

                Dim strMnuValidStat() As String
                'Checking the validity of the menu access depending upon the current login.
                strMnuValidStat = objSecurity.FuncisMnuValid(Session("UNQID"), Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat) + "  " + Now.TimeOfDay.ToString, Session("evBrId"), Session("evJobRole"), StrErrMsg)

                ' "-1" means the menu access is valid. Any other value denies it, and index 1
                ' holds the message to show.
                If strMnuValidStat(0) <> "-1" Then
                    ' The first denied check sets this flag and shows the message. The postback
                    ' that answers the message then goes straight up to the parent, so the same
                    ' message is not shown again and again.
                    If Me.ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        blnStopEvents = True
                        Exit Sub
                    Else
                        ' Set before the message is shown so that the reply postback takes the
                        ' ProcBtnUp branch above.
                        Me.ViewState("IsFromPostBack") = "True"
                        StrRtnErrMsg = strMnuValidStat(1)
                        FnShowMsgPage("PB", False)
                        blnStopEvents = True
                        Exit Sub
                    End If
                End If

                'retrieve the screen tag from session if page is refered in child page
                If Session("evScrType") <> Nothing And Trim(Session("evScrType")) <> "" Then
                    ' evScrType is read once. It is moved into view state and cleared in the
                    ' session so that the next page does not pick it up.
                    Me.ViewState("ScrType") = Trim(Session("evScrType"))
                    'blank the screen type variable
                    Session("evScrType") = ""
                    HdnScrType.Value = Trim(ViewState("ScrType"))
                End If

                'retrieve the entity values in the hidden controls
                GetEntColFrmStorage()

                'Checking wether page is refreshed using statusbar refresh button
                'if page is refereshed, then refresh the values from session variables and retain them in UI.
                ProcRefreshSessions()

                'This part of the code stops outlook while it is popped up in other pages
                If ViewState("OMTaskGroup") <> Nothing Then ProcRegStartOMTask(ViewState("OMTaskGroup"), False)

                'The below code executes only once when the page is loaded first up.
                'If the page request is postback then the below code will not
                'get executed

                If Not IsPostBack Then

                    ' Both buttons start hidden. Outside view mode exactly one is shown: Up on a
                    ' child screen, Close otherwise.
                    BtnParent.Visible = False
                    BtnClose.Visible = False

                    'Initialize dataset and local entity dictionary
                    'and store it in session variables
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                        ' View mode ("V" prefix) keeps the dataset already in the session. Any
                        ' other mode builds a new dataset and entity set.
                        FnInitDataset()
                        procInitEntVar()
                    Else
                        'Retrieve dataset of the page from sessions
                        GetDsfldsFrmSession()
                    End If

                    'Assign UI Values to Entity Values and vice versa
                    ProcAsgnEntValues()

                    'Retrieving Caption from XML File
                    StrXmlCaption = FnXMLforCaption()

                    ' The caption XML is loaded, filled with column values and read back through
                    ' InnerXml, so the stored string includes the filled values.
                    Dim XmlStr As XmlDocument = New XmlDocument()
                    XmlStr.LoadXml(StrXmlCaption)

                    'Assign Column values to the Caption Xml String
                    ProcAsgnValToCaptn(XmlStr)

                    'Retrieve the updated Caption in the same string
                    StrXmlCaption = XmlStr.InnerXml

                    'Assigns the XmlSchema values to the OM Properties
                    objOMan.ScrXmlCaption = StrXmlCaption
                    'Store XML String for Caption in a view state variable
                    ViewState("StrXmlCaption") = StrXmlCaption

                    'Fills the detail line in table in a dataset
                    '--- Action was performed in FnInitDataSet Procedure
                    'Retrieving Structure of Detail Table from Dataset
                    StrDetXmlSchema = dsFlds.GetXmlSchema()
                    'Assigning the XmlDetailSchema values to the OM Properties
                    objOMan.ScrXmlSchema = StrDetXmlSchema
                    ' Postbacks do not rebuild the dataset, so the schema and captions are kept in
                    ' view state and reassigned to the OM object on every request.
                    ViewState("StrDetXmlSchema") = StrDetXmlSchema

                    'Insert Audit Function
                    objAudTrl.FnCallFrmUIInsertAudit(Session("UNQID"), "Screen", Session("evUsrId"), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")

                    'Assigning the dateformat to the datecontrols
                    Dim dtFrmDate As String = Format(TTDFromDate.Text, Global_asax.DateFormat)
                    Dim dtTDate As String = Format(TTDToDate.Text, Global_asax.DateFormat)

                    ' Filled only on the first request. On postbacks the list items come back from
                    ' view state.
                    FnFillcombo(CBOBlockStatus, "LEAVEREASON")

                    'Code inPage when its fired from View
                    If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                        ProcViewPgOpenAction()
                    End If

                    If Session("BtnTriggered") IsNot Nothing Then
                        If Session("BtnTriggered") = "btnGetIt" Then
                            ' BtnTriggered is a one-shot flag set when going up from a child
                            ' screen. It is removed before it is acted on so that a refresh does
                            ' not run the action again.
                            Session.Remove("BtnTriggered")
                            FnGetItAction()
                        ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then
                            'ReMapping of values after coming back from chid page
                            'load the session values to local entity dictionary objects
                            Session.Remove("BtnTriggered")
                            Session.Remove("PrntIDs")

                            ' The toolbar action the parent stored under its own page-number
                            ' prefix becomes this page's operation tag.
                            FnChangeColValues("evOprtnTag", Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN"), False)

                            GetEntColFrmStorage()
                            'assign local and session dataset to each other. 
                            GetDsfldsFrmSession()
                            ' The generic Dsflds key is pointed at the parent's copy of the
                            ' dataset so that FnExecuteTask and FnRetriveFromDs read it.
                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "Dsflds")
                            'Invoke the script which executes the required event
                            FnExecuteTask(False)
                            'Retrieve Values from the Dataset
                            FnRetriveFromDs()

                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True)
                            ' The dataset is re-read after the toolbar action has run. The generic
                            ' key is then removed so only the prefixed copy stays in the session.
                            dsFlds = CType(Session("Dsflds"), DataSet)
                            Session.Remove("Dsflds")
                            FnRetriveFromDs()
                        End If
                    End If

                    'If Screen is not being open through ViewButton then proceed with the following code:
                    If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                        If IsChildPage Then
                            BtnParent.Visible = True
                            FnInitDataset()
                            FnRetSessionVar()   'Retrieve Session variables

                        Else
                            BtnClose.Visible = True

                            ' Assign the Startup Page to PreTBAction variable
                            ' This variable is holding the Previous Toolbar value 
                            If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                                ' Proceed the Cancel Action
                                ProcCancelAction()
                            End If
                        End If
                        'Page has loaded and get it button has been clicked
                        Dim RetVal As Object = FnPageInitFuncs()

                        ' Any value other than "-1" shows a message and sets IsFromPostBack, so
                        ' the user's reply moves up to the parent.
                        If RetVal <> "-1" Then
                            ViewState("IsFromPostBack") = "True"
                            FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                            Exit Sub
                        End If
                        'Retrieve Datset for Repeater control
                        FnRetriveFromDs()
                        ' Keeps the task group set at first load as the default for later
                        ' requests.
                        ViewState("DefaultOMTask") = ViewState("OMTaskGroup")
                    End If
                Else

                    'Retrieving structure of the detail table and caption as it is in
                    'the view state variable
                    StrDetXmlSchema = ViewState("StrDetXmlSchema")
                    StrXmlCaption = ViewState("StrXmlCaption")

                    'Assigns the XmlSchema and XmlCaptions to the OM Properties
                    objOMan.ScrXmlCaption = StrXmlCaption
                    objOMan.ScrXmlSchema = StrDetXmlSchema

                    'Load the entity variables each time the page is posted back
                    GetEntColFrmStorage()
                    'Retrieve dataset of the page from sessions for any further activity
                    GetDsfldsFrmSession()
                End If

                'Store entity variables into hidden control
                AsgnEntColintoStorage()
                'Store local dataset into the session variable
                AsgnDsfldsintoSession()

            Catch ex As Exception
                ' The error is published, its text is placed in the session for the error page,
                ' and the user is redirected there. Every handler on this page follows the same
                ' order.
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        '================================================================================================
        '<Description    : 
        '                 This list of Functions handles those events which is called right before the page
        '                 is rendered in the client
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '================================================================================================
        Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
            Try
                'Store the Parent Page Number into a local Variable
                Dim strPrntPgNo As String

                ' The second field of HdnPageQryStrVal is the parent page number. It is the prefix
                ' of the session keys shared with the parent screen.
                strPrntPgNo = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                'If the Postback is false then the Session variables will be removed. 
                'This part of the code is executed when there is a refresh.

                If Not IsPostBack Then
                    ' PreRender runs after Page_Load has read the parent-prefixed keys, so
                    ' removing them here makes each hand-over from the parent happen once, and a
                    ' later refresh does not replay it.
                    If Session(strPrntPgNo & "PrntTlBarAXN") IsNot Nothing Then
                        Session.Remove(strPrntPgNo & "PrntTlBarAXN")
                    End If
                    If Session(strPrntPgNo & "CALLED") IsNot Nothing Then
                        Session.Remove(strPrntPgNo & "CALLED")
                    End If
                End If

                'Invoke the script which executes the required event
                'Function is called in PageLoad to execute which raises 
                'in PageLoad after postback. So note the same thing while 
                'Doing Modifications
                If Not IsStartupScriptRegistered("ExecuteTask") Then
                    ' Page_Load may already have registered ExecuteTask after returning from a
                    ' child screen. The check keeps the task from being run twice.
                    FnExecuteTask(True)
                End If

                'If the page is to be made enabled/disabled based on User Action,
                'Write the logic in fnOnProcessEnd() function of the JavaScript 
                Dim strScript As String
                strScript = "<script language=JavaScript>"
                strScript = strScript & "fnOnProcessEnd();<"
                strScript = strScript & "/script>"

                ' Registered on every request so that the client script can enable or disable
                ' controls once processing ends.
                RegisterStartupScript("OnProcessEnd", strScript)
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        '================================================================================================
        '<Description    : 
        '                 This section contains those EventHandlers which is called when a toolbar button is 
        '                 clicked
        '                 They trigger the method ProcBindToolBarFunc. For this the button that calls the EventHandler
        '                 is stored in the hidden field ToolTxt.value .               
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '================================================================================================
        Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ' The toolbar code is trimmed because the hidden field can carry surrounding
                ' spaces.
                FnToolbarActions(ToolTxt.Value.Trim(), False)
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try

        End Sub

        '========================================================================================
        '<Description    : 
        '                  This Event Handler handles those events which are not associated 
        '                  with the toolbar
        '<LastModifiedBy : >
        '<LastModifiedOn : 17/05/2007>
        '<Revision       : 2>
        '========================================================================================
        Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
                Dim EventReturn
                EventReturn = FnUIEventRtnFuncs("btnHidden", "ServerClick")
                If EventReturn <> "-1" Then
                    ' Records that this message came from an event and names the control to
                    ' refocus. btnHdnErrMsg_ServerClick splits the value at "#" when the user
                    ' dismisses the message.
                    Me.ViewState("IsFromEvent") = "True#btnHidden"
                    FnShowMsgPage(ToolTxt.Value.Trim(), False)
                    ' Reloads the OM task group from the dataset before leaving, so the message is
                    ' shown with the current task state.
                    FnGetOMTaskGroup(dsFlds)
                    Exit Sub
                End If
                'Retrieve Values from the Dataset
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                Dim strStartup As String
                ' The OM can return script text in evOMSplValue. It runs on the client as a
                ' startup script when it is not empty.
                If FnRtnColValue("evOMSplValue") <> "" Then 'evOMSplValue
                    strStartup = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strStartup)
                End If
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

        '=========================================================================================
        '<Description    : 
        '                 This Event is written to handle the GotFocus of the controls in the 
        '                 Web Page in the pages which are loaded using AJAX. Handling is done 
        '                 through ajaxified hidden button btnGHUHidden
        '<LastModifiedBy : >
        '< LastModifiedOn : 06/06/2007>
        '<Revision       : 1>
        '==========================================================================================
        Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ' A value of "1" means the error path: the current and the previous toolbar values
                ' are both reset to "Z" before the previous action is restored.
                If HdnErrMsgvalue.Value = "1" Then
                    ToolTxt.Value = "Z"
                    PrevToolTxt.Value = "Z"
                    FnChangeToPreTBAction()
                Else
                    FnGHUToolBarAction(ToolTxt.Value.Trim(), False)
                End If
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

#Region " Procedure for Up Button Click"

        '========================================================================================
        '<Description    : 
        '                 This section contains those EventHandlers which handles the ajaxified  hidden button
        '                 i.e The Up business and the return business
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '========================================================================================
        Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                ' The same up-navigation is used when an access-denied or init-failure message is
                ' declined.
                ProcBtnUp()
                ' Set after ProcBtnUp so that the page loaded on return finds it in its first-load
                ' branch and remaps the session values.
                Session("BtnTriggered") = "BtnParent"
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

#Region " Close Button Click"

        '========================================================================================
        '<Description    : 
        '                 This section contains those EventHandlers which handles the ajaxified  hidden button
        '                 i.e Close Button credtes inside Child Window
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '========================================================================================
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

#End Region

#Region " Get It Button Clicked "

        '========================================================================================
        '<Description    : 
        '                   This procedure included in the Server Button Click of the 
        '                   Get It . Once you move away from the Text Box, the 
        '                   Textbox Changed script executes function via JavaScript
        '                   and the function gets reflected in this procedure
        '<LastModifiedBy : >
        '<LastModifiedOn : >
        '<Revision       : >
        '========================================================================================
        Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                FnGetIt()
            Catch ex As Exception
                WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
                Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
                Response.Redirect("/Includes/TTErrPage.aspx")
            End Try
        End Sub

#End Region

#Region " Event for Changing the Field Values thru button click "

        '========================================================================================
        '<Description    : 
        '                 Change the Fields Values in Datasets
        '                 OM Function is Executed for Each Time.
        '                 It is used to Handle the ajaxified hidden button  
        '<LastModifiedBy : >
        '<LastModifiedOn : 10/12/2007 >
        '<Revision       : 2>
        '========================================================================================
        Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
            Try
                If blnStopEvents Then Exit Sub
                Dim StrSplitValue() As String
                ' This local variable hides the field of the same name. Here it holds the user's
                ' answer, "Y" for override, and not an error message.
                Dim StrErrMsg As String
                StrErrMsg = HdnErrMsgvalue.Value
                'Based on the users response whether Y to Override or N to Cancel
                If StrErrMsg = "Y" Then
                    'If user response was true then , blnAllowOverride is set as true so that Message Control will disappear
                    blnAllowOverride = True

                    ' The operation tag saved before the message is restored, and the toolbar
                    ' action is run again with the override allowed.
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                    '''ToolBar Action according to the ViewState("Save")

                    FnToolbarActions(ToolTxt.Value.Trim(), True)

                    ''Sets the HdnErrMsgvalue.Value as nothing
                    HdnErrMsgvalue.Value = ""
                Else
                    'Call to procedure BtnToolBarUp if postback is true
                    If Me.ViewState("IsFromPostBack") = "True" Then
                        ProcBtnUp()
                        If IsChildPage = True Then
                            ' Marks the return so the parent re-runs its stored toolbar action
                            ' when it loads again.
                            Session("BtnTriggered") = "BtnUp"
                        End If
                        'Sets IsFromPostBack to false to come out of loop
                        Me.ViewState("IsFromPostBack") = "False"
                        Exit Sub
                    ElseIf Not IsNothing(ViewState("IsFromEvent")) Then
                        ' The flag is stored as "True#<control id>", so "True#btnHidden" splits
                        ' into "True" and "btnHidden": the flag goes back to "True" and focus
                        ' returns to btnHidden. A value without "#" keeps its single part.
                        StrSplitValue = ViewState("IsFromEvent").Split("#")
                        Select Case StrSplitValue.Length
                            Case 0
                                ViewState("IsFromEvent") = "False"
                            Case 1
                                ViewState("IsFromEvent") = StrSplitValue(0)
                            Case 2
                                ViewState("IsFromEvent") = StrSplitValue(0)
                                SetFocus(StrSplitValue(1))
                        End Select
                    End If

                    ' A message raised by an event only clears the flag. A message raised by the
                    ' toolbar reverts the page to the previous toolbar state.
                    If ViewState("IsFromEvent") <> "True" Then
                        ' When cancelling after a Process-type message on a page with a child
                        ' screen, the current tag is kept and the previous action is forced to
                        ' "M".
                        If ToolTxt.Value = "C" Then
                            If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                                If blnHasChildPage Then
                                    ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                    ViewState("PreTBAction") = "M"
                                End If
                            End If
                        End If


                        'Retrieve Values from the Dataset
                        FnRetriveFromDs()

                        ' Tag and toolbar text are both set back to the previous action, so they
                        ' stay in step.
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        '-- Change the Toolbar text based on edit or closing the page 
                        ToolTxt.Value = ViewState("PreTBAction")

                        '-- Display Record Modify Status 
                        FnRecModifyStatus(True)

                        'Change toolbar to the previously stored toolbar value if the changes are allowed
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
