Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WELNONO.DAL_WELNONO
Imports WELNONO.CLS_WELNONO
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.clsModuleAccessRights
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.SAM
Imports WELNONO.SAM.OM
Imports WELNONOFRW.FRW.TTDeveloper

Namespace WELNONO
Partial Public Class UL_BusinessOperationsEntity_View
    Inherits System.Web.UI.Page

    '------------------------------------------------------------------------------------
    '** Program Name - UL_BusinessOperationsEntity_View.aspx.vb
    '** Create date  - 04 MAY 2012
    '** Description  - This form is for viewing all the saved entries in this table
    '------------------------------------------------------------------------------------

    'Error Handling ************************************
    '***************************************************

#Region "Page Events"


    '***************************************************************************
    '   Event Name      :   Page_PreRender
    '   Inputs          :   sender, e
    '   Return          :    
    '   Description     :   This procedure holds all further post actions
    '       Revision History        ******************
    '       Revised On :       04.10.07
    '       
    '****************************************************************************
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender
        ' Runs after Page_Load and after any click handler of the request, so it sees the state
        ' they leave and registers the scripts that every response must carry.
        Dim strScript As String
        Dim strPageName As String
        Try
            ' The second hidden query field, which procInitEntVar stores as evScrId, prefixes this
            ' screen's session keys.
            strPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' On a first load, this screen's replay keys are removed after Page_Load has used
            ' them, so reopening the screen later does not repeat a parent toolbar action.
            If Not IsPostBack Then
                If Not Session(strPageName & "PrntTlBarAXN") Is Nothing Then
                    Session.Remove(strPageName & "PrntTlBarAXN")
                End If

                If Not Session(strPageName & "CALLED") Is Nothing Then
                    Session.Remove(strPageName & "CALLED")
                End If
 
            End If
            'Re-register the function to process the task for overrides or there are warning messages
            If Not IsStartupScriptRegistered("ExecuteTask") Then
                'This has to call in alert window
                FnExecuteTask(True)
            End If
            'Re-register the function to process the task for OM Activities
            If ViewState("OMTaskGroup") <> Nothing Then
                ' Same registration as in Page_Load, made again here because the handlers that run
                ' in between may change the task group.
                ProcRegStartOMTask(ViewState("OMTaskGroup"), False)
            End If

            ' The closing tag is split across two strings. The joined text is "<script
            ' language=JavaScript>fnOnProcessEnd();</script>", registered with every response that
            ' reaches this point; btnHidden sets fnOnProcessStart as its counterpart.
            strScript = "<script language=JavaScript>"
            strScript += "fnOnProcessEnd();<"
            strScript += "/script>"
            RegisterStartupScript("OnProcessEnd", strScript)

        Catch exp As Exception
            ' Same error route as the other handlers: publish the error, keep the message in
            ' Session("TTErrMsg"), and redirect to the shared error page.
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   btnToolHidden_ServerClick
    '   Inputs          :   sender, e
    '   Return      
    '   Description     :   This procedure is executed when the Toolbar has to be executed
    '       Revision History        ******************
    '       Revised On :       05.25.09
    '       
    '****************************************************************************
    Private Sub btnToolHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToolHidden.ServerClick
        Try
            ' Page_Load sets blnStopEvents when the user is not logged in or the menu check fails;
            ' the handler then does nothing.
            If blnStopEvents Then Exit Sub
            ' The trimmed toolbar code is passed with False here, while the replay paths in
            ' Page_Load and btnHdnErrMsg_ServerClick pass True.
            FnToolbarActions(ToolTxt.Value.Trim, False)
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   btnHidden_ServerClick
    '   Inputs          :   sender, e
    '   Return          :    
    '   Description     :   This procedure is used to get the details from OM..
    '       Revision History        ******************
    '       Revised On :       03.25.09/ 03/26/09
    '****************************************************************************
    Private Sub btnHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' Adds an OnServerClick attribute naming fnOnProcessStart to the rendered button.
            btnHidden.Attributes.Add("OnServerClick", "fnOnProcessStart();")
            Dim blnCheck As Object
            ' FnUIEventRtnFuncs returns "-1" when the btnHidden event succeeds; blnCheck is an
            ' Object and is compared with that string.
            blnCheck = FnUIEventRtnFuncs("btnHidden", "ServerClick")

            If blnCheck <> "-1" Then
                'This is to call in alert box
                ViewState("IsFromEvent") = "True#btnHidden"
                ' The ViewState value "True#btnHidden" is split on "#" in
                ' btnHdnErrMsg_ServerClick, which keeps "True" and puts the focus back on
                ' btnHidden after the message.
                FnShowMsgPage(ToolTxt.Value.Trim, False)
                'Pass the session values to OM Activities
                FnGetOMTaskGroup(dsFlds)
            Else
                'Assign default Session variable values from OM Startup file
                FnRetriveFromDs()
                ' Session values from the OM startup file are assigned only after the form has
                ' been refilled from dsFlds.
                FnAssgnSessValFrmOM()
                ' evOMSplValue is registered as a startup script exactly as stored, so it must
                ' already hold complete script markup; an empty value registers nothing.
                If FnRtnColValue("evOMSplValue") <> "" Then
                    Dim strSplValue As String
                    strSplValue = FnRtnColValue("evOMSplValue")
                    RegisterStartupScript("btnHidden", strSplValue)
                End If
            End If
        Catch ex As Exception
            ExceptionManager.Publish(ex)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    ''' <summary>
    ''' When HdnErrMsgvalue is "1", both toolbar fields are reset to "Z" and the screen returns to
    ''' its previous toolbar state; otherwise the trimmed toolbar code goes to FnGHUToolBarAction
    ''' with False.
    ''' </summary>
    Private Sub btnGHUHidden_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGHUHidden.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            If HdnErrMsgvalue.Value = "1" Then 'When Error is recived in GetNExt
                ToolTxt.Value = "Z"
                PrevToolTxt.Value = "Z"
                FnChangeToPreTBAction()
            Else
                FnGHUToolBarAction(ToolTxt.Value.Trim, False)
            End If
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   BtnParent_ServerClick
    '   Description     :   Call the function that returns the URL of the parent from the query string 
    '                       and executes the function for redirecting to the parent page
    '       Revision History        ******************
    '       Revised On :       02.01.07
    '       
    '****************************************************************************
    Private Sub BtnParent_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnParent.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ' ProcBtnUp only registers a client script, so the session flag set next is in place
            ' before the browser leaves. The flag is session-wide; Page_Load removes it on a later
            ' first load and replays the stored toolbar action.
            ProcBtnUp()
            Session("BtnTriggered") = "BtnParent"
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   BtnClose_ServerClick
    '   Inputs          :   sender, e
    '   Return          :    
    '   Description     :   This procedure redirection to the first page of the module
    '       Revision History        ******************
    '       Revised On :       01.12.07
    '       
    '****************************************************************************
    Private Sub BtnClose_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            ProcBtnClose()
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   btnGetIt_ServerClick
    '   Inputs          :   sender, e
    '   Return          :    
    '   Description     :   This procedure gets the selected entries in the list into the text boxes
    '                       incase of RecFind Event ()..
    '       Revision History        ******************
    '       Revised On :       02.01.07
    '       
    '****************************************************************************
    Private Sub btnGetIt_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            FnGetIt()
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   btnHdnErrMsg_ServerClick
    '   Inputs          :   sender, e
    '   Return      
    '   Description     :   This procedure Sets the ToolBar ad Moves to Previous state when the user 
    '                       selects a warning or override to continue processing
    '       Revision History        ******************
    '       Revised On :       04.18.07
    '       
    '****************************************************************************

    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub

            Dim blnCancel As Boolean = False

            ' This local hides the page field StrErrMsg within the handler and holds the user's
            ' reply from the hidden field, such as "Y" or "N".
            Dim StrErrMsg As String = HdnErrMsgvalue.Value

            ' Override path: a "Y" reply to a message containing BRExceptions (both compared in
            ' upper case) allows the override. The operation tag saved in PreTBAction is restored,
            ' the toolbar action is rerun with True, and the reply is cleared.
            If StrErrMsg = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then 'added for relese 1.2
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
            ElseIf ViewState("IsFromPostBack") = "True" Then
                ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                Dim StrPageName As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

                Session(StrPageName & "EntColl") = Nothing
                Session(StrPageName & "Dsflds") = Nothing
            Else
                ' Example: "True#btnHidden" splits into two parts, so IsFromEvent becomes "True"
                ' and the focus goes to btnHidden; a value without "#" is kept as it is.
                If Not IsNothing(ViewState("IsFromEvent")) Then
                    Dim strFromEvent() As String = ViewState("IsFromEvent").Split("#")

                    Select Case strFromEvent.Length
                        Case 0
                            ViewState("IsFromEvent") = "False"
                        Case 1
                            ViewState("IsFromEvent") = strFromEvent(0)
                        Case 2
                            ViewState("IsFromEvent") = strFromEvent(0)
                            SetFocus(strFromEvent(1))
                    End Select
                End If

                ' Unless the message came from an event handler, the screen is rolled back to the
                ' toolbar action saved in PreTBAction; for an event message only the flag is
                ' reset.
                If ViewState("IsFromEvent") <> "True" Then
                    ' Applies only to the "C" action with a Process message. A "N" reply cancels;
                    ' otherwise, on a page with a child page, the current tag is kept in
                    ' OprtnTagTemp and PreTBAction becomes "M".
                    If ToolTxt.Value = "C" Then
                        If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                            If StrErrMsg = "N" Then
                                blnCancel = True
                            ElseIf blnHasChildPage Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                    ' The form is refilled from dsFlds before the rollback decisions below.
                    FnRetriveFromDs()


                    ' Cancel first resets PreTBAction to "Z", so the lines after this block also
                    ' set the tag and ToolTxt to "Z".
                    If blnCancel Then
                        'Set the present values as previous once .. REQUIRED TO Initialize
                        ViewState("PreTBAction") = "Z"
                        ProcCancelAction()
                    ElseIf StrScrType = "V" And ViewState("PreTBAction") = "V" Then

                        ' On a view-type screen returning to "V", the action becomes "Z" and the
                        ' toolbar is rerun for it.
                        ViewState("PreTBAction") = "Z"
                        FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)
                        FnToolbarActions(ViewState("PreTBAction"), True)
                    End If
                    ' In every branch, the tag and the toolbar field end equal to PreTBAction; for
                    ' example, after the child-page case both become "M".
                    FnChangeColValues("evOprtnTag", ViewState("PreTBAction"), False)

                    ToolTxt.Value = ViewState("PreTBAction")

                    ' The modification status and the toolbar are refreshed only after the tag and
                    ' ToolTxt agree.
                    FnRecModifyStatus(True)
                    FnChangeToPreTBAction()

                Else
                    ViewState("IsFromEvent") = "False"
                End If
            End If
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


    '***************************************************************************
    '   Event Name      :   Page_Unload
    '   Inputs          :   sender, e
    '   Return          :    
    '   Description     :   This procedure kills the interface objects from memory when performing Unload
    '       Revision History        ******************
    '       Revised On :       09.08.09
    '****************************************************************************
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' Releases the page's references at unload; every value assigned here is a page field.
        Try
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

            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch exp As Exception
            ExceptionManager.Publish(exp)
            Session("TTErrMsg") = TTException.GetErrMsg(Err.Number, Err.Description, strlang, exp)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#End Region

#Region "Private Functions"


    '*******************************************************************************
    '   Function Name   :   procInitEntVar
    '   Inputs          :   
    '   Return          :   -
    '   Description     :   The procedure initialize the entity assign values to the collection objects
    '*******************************************************************************
    Private Sub procInitEntVar()
        ' ReDim gives 24 slots, indices 0 to 23. Each slot is a Collection holding the value under
        ' the key "INNERTEXT" and the entity name under the key "NAME", so a new entry needs a
        ' higher ReDim bound.
        Try
            'This will initialize the server var list.
            ReDim ColnEntVar(23)
            '----------------------------------------            
            ColnEntVar(0) = New Collection()
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
            '***********************************************
            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")
            '***************************************
            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")
            '****************************************
            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")
            '****************************************
            ColnEntVar(4) = New Collection()
            ' Fields 1, 2 and 4 of the hidden query value give the menu id, screen id and access
            ' rights, matching the order ProcBtnUp writes: MId|ScrId|MenuPath|AccessRights.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            '****************************************
            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            '*************************************
            ColnEntVar(6) = New Collection()
            ' The operation tag starts as "Z"; Page_Load treats only a tag starting with "V" as
            ' view mode.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            '****************************************
            ColnEntVar(7) = New Collection()
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")
            '****************************************
            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")
            '****************************************
            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")
            '****************************************
            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")
            '****************************************
            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")
            '****************************************
            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")
            '****************************************
            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")
            '****************************************
            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            '*************************************************
            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            '*************************************************


            ColnEntVar(16) = New Collection()
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            '*************************************************
            ColnEntVar(17) = New Collection()
            ' Same value that Page_Load stores in Session("UNQID").
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            '*************************************************
            ColnEntVar(18) = New Collection()
            ' Starts empty, and btnHidden registers it as a script only once it holds a value.
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            '-----------------------------------------
            ColnEntVar(19) = New Collection()
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection()
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")
            '---------------------------------------
            ColnEntVar(21) = New Collection()
            ' These three entries, with evRecStatus, feed the status bar in FnRetriveFromDs.
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")
            '---------------------------------------
            ColnEntVar(22) = New Collection()
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")
            '---------------------------------------
            ColnEntVar(23) = New Collection()
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")
            '---------------------------------------
        Catch ex As Exception

            Throw
        End Try
    End Sub


    '***************************************************************************
    '   Function Name   :   ProcBtnUp
    '   Inputs          :   -
    '   Return          :   -
    '   Description     :  Returns the URL of the parent from the query string 
    '                      and executes the function for redirecting to the parent page
    '       Revision History        ******************
    '       Revised On :       02.01.07
    '       
    '****************************************************************************
    Private Sub ProcBtnUp()
        Try
            Dim dsParentCaption As New DataSet
            Dim drParentRow As DataRow
            Dim StrLinkVal, StrMnuPath, StrMnuType, strScript As String

            ' The first argument joins the screen id, user id and time of day into one string; the
            ' menu id, user id and job role select the parent menu entry.
            dsParentCaption = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
                                                FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            ' Nothing happens when no table comes back; a returned table must hold at least one
            ' row, because Rows(0) is read.
            If dsParentCaption.Tables.Count > 0 Then
                drParentRow = dsParentCaption.Tables(0).Rows(0)


                Dim tempStr As String
                ' The hidden query value is overwritten with the parent's four fields so that
                ' FnRetPageHdnVal can read them, then restored further down. For example, MId
                ' "12", ScrId "S5", MenuPath "A/B" and AccessRights "R" give "12|S5|A/B|R".
                tempStr = HdnPageQryStrVal.Value

                HdnPageQryStrVal.Value = FnChkDBNull(drParentRow("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drParentRow("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drParentRow("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drParentRow("AccessRights"), "String").Trim


                StrLinkVal = FnChkDBNull(drParentRow("link"), "String").Trim
                StrMnuType = FnChkDBNull(drParentRow("MnuType"), "String").Trim

                ' A link of menu type "M" is used unchanged; any other type gets ACR, MID, SCR and
                ' a URL-encoded MPT built from the parent's fields.
                If StrMnuType = "M" Then
                    StrMnuPath = StrLinkVal
                Else
                    StrMnuPath = StrLinkVal & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & _
                                        "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                'Get back the old querystring value into the hidden field
                HdnPageQryStrVal.Value = tempStr

                drParentRow = Nothing

                ' The navigation happens in the browser through FnLinkUp once the page renders, so
                ' server code after this call still runs.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & StrMnuPath & "')</SCRIPT>"

                RegisterStartupScript("UpMenu", strScript)
            End If
        Catch exp As Exception

            ' Rethrown so that the calling handler publishes the error and redirects.
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
