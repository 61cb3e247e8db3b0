Imports WELNONO.SAM ' BS - Frame Work Reference
Imports System.Web.UI.WebControls
Imports WELNONO.DAL_WELNONO
Imports System.Xml

Imports System.Web


Namespace WELNONO
Partial Public Class UL_UserTimeRestriction_Add
    Inherits System.Web.UI.Page


#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Every handler follows the same pattern: publish the exception, store a message for
            ' the shared error page, then redirect to it.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

#End Region

    ' This fucntion is used to initialise the Objects
    ' Starting point of the Program execution
    Private blnStopEvents As Boolean 'Set in Page_Load when the button handlers must not run for this request
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try


            'Code added to  automatically log-out the session
            Dim StrlogScript As String
            Dim StrSessnScript As String

            'Retreive the logged In values:
            Dim strData() As String
            'Here we set the timeout period in the client side and calls the FnSessionEnded() method after
            'the time interval.
            StrSessnScript = "<script language=javascript> window.setTimeout('FnSessionEnded()'," & Session.Timeout * 60 * 1000 & ")" & "</script>"
            ' Session.Timeout is in minutes and setTimeout needs milliseconds: 20 minutes becomes
            ' 20 * 60 * 1000 = 1,200,000.
            RegisterStartupScript("SessionExp", StrSessnScript)

            'Check if the User Id is  Null then Return to Login Page
            If Session("evUsrId") = "" Then
                ' A missing session value also compares equal to "" here, so an expired session
                ' goes to the login page. The redirect is done by client script, and the Exit Sub
                ' skips all security and state work.
                StrlogScript = "<SCRIPT language='javascript'>FnLinkUp('/UI_login.aspx')</SCRIPT>"
                RegisterStartupScript("Login", StrlogScript)
                blnStopEvents = True
                Exit Sub
            End If

            'Initalising Post Back Values


            If Not IsPostBack Then
                'show invisible parent button
                FnVerifyChildPage()
                'Screen Related Variables are intialised 
                FnInitScrSessions()
            Else
                ' Page fields do not survive between requests, so the child-page flag set on first
                ' load is restored from ViewState on each postback.
                IsChildPage = Me.ViewState("IsChildPage")
            End If

            'Do the Security Check Function Before Moving Any Further
            Session("UNQID") = Session.SessionID

            strData = objSecurity.FuncisMnuValid(CStr(Session("UNQID")), CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), (Format(Now.Date, Global_asax.DateFormat) & "  " & Now.TimeOfDay.ToString), CStr(Session("evBrId")), CStr(Session("evJobRole")), StrErrMsg)
            ' Only "-1" in the first element lets the load continue; any other value stops it,
            ' with the message text taken from the second element.
            If strData(0) <> "-1" Then

                ' The first rejection shows the message page and sets the flag. A later request
                ' that is rejected again goes straight back to the parent screen instead of
                ' repeating the message.
                If Me.ViewState("IsFromPostBack") = "True" Then
                    ProcBtnUp()
                    blnStopEvents = True
                    Exit Sub
                Else
                    Me.ViewState("IsFromPostBack") = "True"
                    StrRtnErrMsg = strData(1)
                    FnShowMsgPage("PB", False)
                    blnStopEvents = True
                    Exit Sub
                End If
            End If

            ' following code added for toolbar implementation starts here
            If Session("evScrType") <> Nothing And Trim(CStr(Session("evScrType"))) <> "" Then
                'Save the initial value in ViewState
                Me.ViewState("ScrType") = Trim(Session("evScrType"))
                'Initialize session to empty string as no more required
                Session("evScrType") = ""
                ' The screen type is used once: it is kept in ViewState and the hidden field, and
                ' the session value is cleared so another screen does not pick it up.
                HdnScrType.Value = Trim(Me.ViewState("ScrType"))
            End If
            '**************************************

            'Get the Dataset from the coll.

            GetEntColFrmStorage()

            ProcRefreshSessions()

            ' A task group saved in ViewState is registered again on every request, on first load
            ' and on postback alike.
            If Me.ViewState("OMTaskGroup") <> Nothing Then
                ProcRegStartOMTask(CStr(Me.ViewState("OMTaskGroup")), False)
                
            End If

            If Not IsPostBack Then

                ' Both buttons start hidden. Outside view mode exactly one is shown again: Parent
                ' for a child page, Close otherwise.
                BtnParent.Visible = False
                BtnClose.Visible = False

                ' A first letter of "V" means view mode. View mode reuses the dataset from the
                ' session instead of building a new one with new entity variables.
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then

                    FnInitDataset()

                    'Initializing the Entity Variables
                    procInitEntVar()
                Else

                    GetDsfldsFrmSession()
                End If
                'Assign the control values
                'from the dataset to screen
                ProcAsgnEntValues()

                StrXmlCaption = FnXMLforCaption()

                Dim xmlDoc As XmlDocument

                xmlDoc = New XmlDocument
                xmlDoc.LoadXml(StrXmlCaption)
                ProcAsgnValToCaptn(xmlDoc)
                StrXmlCaption = xmlDoc.InnerXml()

                ' InnerXml : XMLString Without Xml Header 
                objOMan.ScrXmlCaption = StrXmlCaption
                ' The caption and the schema are kept in ViewState so a postback can hand them
                ' back to objOMan without rebuilding them.
                Me.ViewState("StrXmlCaption") = StrXmlCaption

                ''To Register the XML Schema of the Details section
                StrDetXmlSchema = dsFlds.GetXmlSchema
                objOMan.ScrXmlSchema = StrDetXmlSchema
                Me.ViewState("StrDetXmlSchema") = StrDetXmlSchema


                ' The audit entry is written only on first load, so postbacks on the same screen
                ' do not add more page-open records.
                objAudTrl.FnCallFrmUIInsertAudit(CStr(Session("UNQID")), "Screen", CStr(Session("evUsrId")), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Format(Now.Date, Global_asax.DateFormat), "PageLoad")


                'Assign a default action if user is viewing a record
                If Left(FnRtnColValue("evOprtnTag"), 1) = "V" Then
                    ProcViewPgOpenAction()
                End If
                ''when the page is loaded for the first time after clicking the getit button in a search page, excute those functionalities
                '' View Pageload diferent from add / modify page load(when come back from search page)
                If Session("BtnTriggered") IsNot Nothing Then
                    If Session("BtnTriggered") = "btnGetIt" Then

                        ' The trigger is removed before acting on it, so the get-it action runs
                        ' once per trigger and not on every later load.
                        Session.Remove("BtnTriggered")


                        FnGetItAction()


                    ElseIf Session("BtnTriggered") = "BtnParent" Or Session("BtnTriggered") = "BtnUp" Then ''btnparent(toolbardown) clicked in search page 

                        Session.Remove("BtnTriggered")

                        Session.Remove("PrntIDs")

                        ' Session keys are prefixed with the second query-string value, so each
                        ' process keeps its own parent action and dataset.
                        Dim strTBAct As String = CStr(Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN"))
                        ' An empty parent toolbar action ends the load here, so the toolbar setup
                        ' below and the storage writes at the end of Page_Load are skipped for
                        ' this request.
                        If strTBAct = "" Then
                            'now it comes to the parent page in bw , if view btn clicked in search page ,the binding part will execute by execute task
                            ''it wil not come here
                            Exit Sub

                            ''ViewState("evOprtnTag") will be null ,that means when return back in search add btn clicked with control break
                        Else
                            ''This will execute exet task in this page 
                            FnChangeColValues("evOprtnTag", strTBAct, False)


                            GetEntColFrmStorage()

                            ''Get the DataSet from the collection 

                            GetDsfldsFrmSession()

                            ' The following code will be execute task ,This will bind the  data store in dataset

                            Session("Dsflds") = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "Dsflds")
                            FnExecuteTask(False)

                            FnRetriveFromDs()
                            '' need to render the toolbar to view btn , for except the view btn (It will not at an edit mode)
                            ToolTxt.Value = Session(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "PrntTlBarAXN")
                            FnToolbarActions(ToolTxt.Value, True)
                            ' The dataset is read back after the toolbar action; removing the key
                            ' leaves no Dsflds entry for a later request.
                            dsFlds = CType(Session("Dsflds"), DataSet)
                            Session.Remove("Dsflds")
                            ' Binding runs a second time because dsFlds has just been replaced by
                            ' the copy read from the session.
                            FnRetriveFromDs()
                        End If
                    End If
                End If

                ''Toolbar Code :Start
                If Left(FnRtnColValue("evOprtnTag"), 1) <> "V" Then
                    If IsChildPage = True Then
                        'The Visible property is set to true otherwise it will select from the default value
                        BtnParent.Visible = True
                        FnInitDataset()
                        FnRetSessionVar()
                    Else
                        BtnClose.Visible = True
                        ' Disabling the Close Button with Back to Parent button


                        If ToolTxt.Value = "Z" Or ToolTxt.Value = "" Then
                            ' A toolbar value of "Z" or an empty value resets the screen through
                            ' the cancel action.
                            ProcCancelAction()
                        End If

                    End If



                    Dim PgLoad As Object
                    PgLoad = FnPageInitFuncs()
                    ' Any value other than "-1" stops the load and shows the message page, using
                    ' the first letter of the operation tag as the mode.
                    If PgLoad <> "-1" Then
                        Me.ViewState("IsFromPostBack") = "True"
                        FnShowMsgPage(Left(FnRtnColValue("evOprtnTag"), 1), False)
                        Exit Sub
                    End If


                    '' bind the datata from dataset into control
                    FnRetriveFromDs()
                    ''Toolbar Code :Start

                    'Stores Previous ToolBarTxt Value in case relaod button ViewState set to Z in Bindtoolbar

                    ' Assign the hidden field with the existing value(which was initialized in Btn_Reload) 
                    ' before loading using the FnRetriveFromDs() function
                    HdnDynTlBrChange.Value = ToolTxt.Value & "#" & HdnDynTlBrChange.Value


                    ' The task group from first load is kept as the default for this screen.
                    Me.ViewState("DefaultOMTask") = Me.ViewState("OMTaskGroup")
                End If


            Else

                'To Register the XML Schema of the Details section
                StrDetXmlSchema = CStr(Me.ViewState("StrDetXmlSchema"))
                StrXmlCaption = CStr(Me.ViewState("StrXmlCaption"))
                objOMan.ScrXmlCaption = StrXmlCaption
                objOMan.ScrXmlSchema = StrDetXmlSchema
                GetEntColFrmStorage()

                GetDsfldsFrmSession()

            End If

            ' These writes run at the end of every load that reaches them. The early Exit Sub
            ' paths (no user, rejected menu, empty parent action, failed init) skip them, and the
            ' next request then reads whatever was stored before.
            AsgnEntColintoStorage()
            AsgnDsfldsintoSession()

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub


    Private Sub Page_PreRender(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.PreRender
        Dim scriptString As String
        Dim strProcName As String

        Try

            strProcName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not IsPostBack Then
                If Not Session(strProcName & "PrntTlBarAXN") Is Nothing Then
                    ' Page_Load has already read PrntTlBarAXN for this process, so removing it
                    ' here, on first load only, keeps a later first load from reusing the same
                    ' parent action.
                    Session.Remove(strProcName & "PrntTlBarAXN")

                End If
                If Not Session(strProcName & "CALLED") Is Nothing Then
                    Session.Remove(strProcName & "CALLED")
                End If
            End If


            ' The task runs only if nothing earlier in this request registered the ExecuteTask
            ' script.
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                FnExecuteTask(True)
            End If

            scriptString = "<script language=JavaScript>"
            ' fnOnProcessEnd is sent with every response and pairs with fnOnProcessStart on the
            ' hidden button.
            scriptString += "fnOnProcessEnd();<"
            scriptString += "/script>"
            RegisterStartupScript("OnProcessEnd", scriptString)

        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnToolHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim strVal As Object
            Dim sptval As String
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            strVal = FnUIEventRtnFuncs("btnHidden", "ServerClick")
            ' On failure the event is recorded as "True#btnHidden", so confirming the message
            ' later returns focus to this button.
            If strVal <> "-1" Then
                Me.ViewState("IsFromEvent") = "True#btnHidden"
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                FnGetOMTaskGroup(dsFlds)
            Else
                FnRetriveFromDs()
                FnAssgnSessValFrmOM()
                ' A non-empty special value is sent to the browser as a startup script.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    sptval = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", sptval)
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub

    Private Sub btnGHUHidden_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            ' A value of "1" resets both the current and the previous toolbar action to "Z" before
            ' restoring the earlier toolbar state.
            If HdnErrMsgvalue.Value = "1" Then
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

    Private Sub BtnParent_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnUp()
            ' The trigger is left in the session for the parent screen, which reads it on its next
            ' first load.
            Session("BtnTriggered") = "BtnParent"
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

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

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick

        Try
            If blnStopEvents Then Exit Sub


            Dim ErrMsgValue As String
            Dim arrTid() As String
            ErrMsgValue = HdnErrMsgvalue.Value
            ' "Y" confirms an override. The flag lasts only for this request, and the hidden value
            ' is cleared so the same confirmation is not applied twice.
            If ErrMsgValue = "Y" Then


                blnAllowOverride = True

                FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)


                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""


            ElseIf Me.ViewState("IsFromPostBack") = "True" Then

                ProcBtnUp()

                ''If one of procedures called and btnup became visible contains child proc then set session var to "BtnUp"
                ''to run it from the parent page
                If IsChildPage = True Then

                    ' The parent screen reads "BtnUp" from the session to rerun the returned-to
                    ' workflow.
                    Session("BtnTriggered") = "BtnUp"
                End If
                Me.ViewState("IsFromPostBack") = "False"
            Else
                If Not IsNothing(Me.ViewState("IsFromEvent")) Then
                    ' An event value like "True#btnHidden" splits into "True" and "btnHidden", so
                    ' the flag is restored to "True" and focus returns to that control.
                    arrTid = Me.ViewState("IsFromEvent").Split("#")
                    Select Case arrTid.Length
                        Case 0
                            Me.ViewState("IsFromEvent") = "False"
                        Case 1
                            Me.ViewState("IsFromEvent") = arrTid(0)
                        Case 2
                            Me.ViewState("IsFromEvent") = arrTid(0)

                            SetFocus(arrTid(1))

                    End Select
                End If


                ' Only a value other than "True" restores the previous toolbar action; an
                ' event-driven message just clears the flag.
                If Me.ViewState("IsFromEvent") <> "True" Then

                    ' Added for the scenario when while working on the SchType page(child page) 
                    ' We clicked on save on Details page and the scehduled type page is opened
                    ' Once the save on Schedule type page is complete we restore the original ActionTAg
                    If ToolTxt.Value = "C" Then
                        ' Both sides are upper-cased, so the message-type match ignores case.
                        If FnIsMsgTypeExist(UCase(Me.ViewState("StrRtnErrMsg")), UCase("Process")) Then

                            If blnHasChildPage = True Then

                                ' The current operation tag is kept so it can be restored after
                                ' the child screen saves, and the previous action becomes modify.
                                Me.ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")

                                Me.ViewState("PreTBAction") = "M"

                            End If
                        End If
                    End If
                    FnRetriveFromDs()
                    FnChangeColValues("evOprtnTag", Me.ViewState("PreTBAction"), False)

                    ToolTxt.Value = Me.ViewState("PreTBAction")
                    FnRecModifyStatus(True)

                    FnChangeToPreTBAction()
                Else
                    Me.ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub


    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' Procedure : Page_Unload
    ' DateTime  : 12/13/2004 15:21
    ' Purpose   : Disposes the Objects
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Unload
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
        Catch ex As Exception
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
End Class
End Namespace
