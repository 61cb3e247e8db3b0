Imports WELNONOFRW
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONO.SAM

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Namespace WELNONO
Partial Public Class UL_FRWBusnsRulesEnt_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles the toolbar postbacks, end-of-request cleanup and per-screen session storage for an
    ''' entity view page. Entity variables live in ColnEntVar, an array of Collections that each
    ''' hold a value under "INNERTEXT" and a variable name under "NAME". The array is built from
    ''' session values and from the pipe-separated hidden field HdnPageQryStrVal, where position 1
    ''' is the menu id, 2 the screen id, 3 the menu path and 4 the access rights. Between postbacks
    ''' it is kept in Session under keys built from the screen id. Helper methods rethrow their
    ''' exceptions, so the event handlers' Catch blocks log the error, store a message and redirect
    ''' to the shared error page.
    ''' </summary>
    Private Sub btnGetIt_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIt.ServerClick
        Try
            ' When blnStopEvents is set, the handler returns before FnGetIt runs, so the postback
            ' does no retrieval.
            If blnStopEvents Then Exit Sub


            FnGetIt()

        Catch ex As Exception
            ' Every handler reports errors the same way: the exception is published, a message in
            ' the user's language (strlang) is stored in Session("TTErrMsg") for the error page,
            ' and the response is redirected there.
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    ''' <summary>
    ''' HdnErrMsgvalue carries the user's Y/N answer to the last message shown, and
    ''' ViewState("StrRtnErrMsg") holds that message. ViewState("PreTBAction") holds the toolbar
    ''' action to return to. This handler decides between override, navigating up, or restoring the
    ''' earlier toolbar state.
    ''' </summary>
    Private Sub btnHdnErrMsg_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHdnErrMsg.ServerClick
        Try
            If blnStopEvents Then Exit Sub
            Dim blnRtnCancel As Boolean
            Dim strErrAction As String
            blnRtnCancel = False
            strErrAction = HdnErrMsgvalue.Value

            ' Both sides are uppercased before the type check. Because VB's And does not
            ' short-circuit, FnIsMsgTypeExist is called even when the answer is not "Y".
            If strErrAction = "Y" And FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("BRExceptions")) Then
                ' For a "Y" to a BRExceptions message, the override flag is set and the pending
                ' toolbar action in ToolTxt is run again. The answer is then cleared so a later
                ' postback does not repeat the override.
                blnAllowOverride = True
                FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                FnToolbarActions(ToolTxt.Value.Trim, True)
                HdnErrMsgvalue.Value = ""
                Exit Sub


            End If
            ' The "True" flag sends the user to the parent menu. Child pages also record "BtnUp"
            ' in the session. The flag is reset, and this screen's cached entity collection and
            ' field dataset are dropped. On the next load, GetEntColFrmStorage therefore rebuilds
            ' the variables through procInitEntVar.
            If ViewState("IsFromPostBack") = "True" Then
                Call ProcBtnUp()
                If IsChildPage = True Then
                    Session("BtnTriggered") = "BtnUp"
                End If
                ViewState("IsFromPostBack") = "False"
                Dim strschid As String
                strschid = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
                Session(strschid & "EntColl") = Nothing
                Session(strschid & "Dsflds") = Nothing
                Exit Sub
            End If

            ' IsFromEvent may hold "flag#controlId". For example, "True#txtCode" is split so that
            ' ViewState keeps "True" and focus moves to txtCode. A value without "#" is kept as it
            ' is.
            If IsNothing(ViewState("IsFromEvent")) = False Then
                Dim LsFocus() As String = ViewState("IsFromEvent").Split("#")

                If LsFocus.Length = 0 Then
                    ViewState("IsFromEvent") = "False"
                ElseIf LsFocus.Length = 1 Then
                    ViewState("IsFromEvent") = LsFocus(0)
                ElseIf LsFocus.Length = 2 Then
                    ViewState("IsFromEvent") = LsFocus(0)

                    SetFocus(LsFocus(1))
                End If


            End If

            ' Any flag other than "True" means the postback came from the message box itself, so
            ' the previous toolbar state is restored.
            If ViewState("IsFromEvent") <> "True" Then

                ' After a "C" action answered on a Process-type message, "N" cancels. Any other
                ' answer, on a page with a child page, saves the current operation tag in
                ' OprtnTagTemp and switches the pending action to "M".
                If ToolTxt.Value = "C" Then
                    If FnIsMsgTypeExist(UCase(ViewState("StrRtnErrMsg")), UCase("Process")) Then
                        If (strErrAction = "N") Then
                            blnRtnCancel = True
                        Else
                            If (blnHasChildPage) Then
                                ViewState("OprtnTagTemp") = FnRtnColValue("evOprtnTag")
                                ViewState("PreTBAction") = "M"
                            End If
                        End If
                    End If
                End If
                ' The record is reloaded from the dataset before the operation tag and toolbar are
                ' changed.
                FnRetriveFromDs()

                ' A cancel resets the pending action to "Z", the same value procInitEntVar gives
                ' evOprtnTag, before ProcCancelAction runs.
                If (blnRtnCancel) Then
                    ViewState("PreTBAction") = "Z"
                    ProcCancelAction()
                ElseIf (StrScrType = "V" And ViewState("PreTBAction") = "V") Then
                    ViewState("PreTBAction") = "Z"
                    FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                    FnToolbarActions(CType(ViewState("PreTBAction"), String), True)
                End If
                ' Whatever branch ran, the evOprtnTag entity variable and the client-side ToolTxt
                ' both end up holding PreTBAction, so server and page agree on the current action.
                FnChangeColValues("evOprtnTag", CType(ViewState("PreTBAction"), String), False)
                ToolTxt.Value = ViewState("PreTBAction")
                FnRecModifyStatus(True)

                Call FnChangeToPreTBAction()
            Else
                ' Resetting the flag makes the next postback of this button take the restore path.
                ViewState("IsFromEvent") = "False"
            End If

        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub
    ''' <summary>
    ''' Runs at the end of each request and drops the page's references to helper objects, datasets
    ''' and cached values. Setting ColnEntVar or dsFlds to Nothing here does not remove the copies
    ''' already stored in Session; those stay until cleared by key.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        Try
            objOMan = Nothing
            objTdll = Nothing
            objUIFunctions = Nothing
            StrSeperator = Nothing
            objErr = Nothing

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


            Me.blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch ex As Exception
            FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try

    End Sub

    '*************************************************************************************************************
    '*************************************************************************************************************
    '*Description    : This Method used for initializing the Value for Collection object ColnEntVar
    '         which holds the value for all the Entity Variables used for the page.
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub procInitEntVar()
        Try

            ' ReDim with upper bound 23 gives 24 entries, indexes 0 to 23. Each entry is keyed by
            ' "INNERTEXT" for the value and "NAME" for the variable name. Entries with "" start
            ' empty and are filled later.
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")
            ColnEntVar(4) = New Collection
            ' The menu id, screen id and access rights come from positions 1, 2 and 4 of the
            ' pipe-separated hidden field.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")
            ColnEntVar(6) = New Collection
            ' The operation tag starts at "Z", the same reset value the toolbar restore logic
            ' uses.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")
            ColnEntVar(17) = New Collection
            ' The ASP.NET session id serves as the value for evGenUniqueID.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")

        Catch ex As Exception
            ' A bare Throw keeps the original stack trace, so the calling event handler's Catch
            ' can publish and redirect.
            Throw

        End Try
    End Sub
    '*************************************************************************************************************
    '*************************************************************************************************************
    '*Description    : This Method used for Redirect to the Parent Page based on the Menu Type
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub ProcBtnUp()
        Try
            Dim PageLink, FinalLink, mnutyp, strScript As String
            Dim dsparam As New DataSet
            Dim MstrRow As DataRow
            Dim strMnuIdSesIdau As String
            ' Asks for the parent menu's details for the current menu, user and job role. The
            ' first argument joins screen id, user id and the time of day into one string.
            dsparam = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))


            ' Only a returned table leads to navigation. Rows(0) requires that table to have at
            ' least one row.
            If dsparam.Tables.Count > 0 Then
                MstrRow = dsparam.Tables(0).Rows(0)
                ' The hidden field is saved and temporarily replaced with the parent's
                ' "MId|ScrId|MenuPath|AccessRights". FnRetPageHdnVal can then read the parent's
                ' values by position. The saved value is put back once the link is built.
                strMnuIdSesIdau = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(MstrRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("AccessRights"), "String").Trim()
                PageLink = FnChkDBNull(MstrRow("link"), "String").Trim()
                mnutyp = FnChkDBNull(MstrRow("MnuType"), "String").Trim()
                ' Menu type "M" uses the link as it is. Otherwise the parent's values are
                ' appended. For example, link "/X.aspx", MId "12", ScrId "S5", MenuPath "Home >
                ' Rules" and AccessRights "RW" give
                ' "/X.aspx?ACR=RW&MID=12&SCR=S5&MPT=Home+%3e+Rules", where only the menu path is
                ' URL-encoded.
                If mnutyp = "M" Then
                    FinalLink = PageLink
                Else
                    FinalLink = PageLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = strMnuIdSesIdau
                MstrRow = Nothing
                ' Navigation happens in the browser: the startup script calls the client function
                ' FnLinkUp with the built link once the page loads.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & FinalLink & "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If


        Catch ex As Exception
            Throw
        End Try

    End Sub
    '*************************************************************************************************************
    '*************************************************************************************************************
    '*Description    : This Method used for Redirect to the Top Menu Page
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub ProcBtnClose()
        Try
            Dim PageLink, FinalLink, mnutyp, strScript As String
            Dim dsparam As New DataSet
            Dim MstrRow As DataRow
            Dim strMnuIdSesIdau As String
            ' Same steps as ProcBtnUp, but the target is the top menu, and the script is
            ' registered under its own key, "CloseMenu".
            dsparam = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, _
            FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))
            If dsparam.Tables.Count > 0 Then
                MstrRow = dsparam.Tables(0).Rows(0)
                strMnuIdSesIdau = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(MstrRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(MstrRow("AccessRights"), "String").Trim()
                PageLink = FnChkDBNull(MstrRow("link"), "String").Trim()
                mnutyp = FnChkDBNull(MstrRow("MnuType"), "String").Trim()
                If mnutyp = "M" Then
                    FinalLink = PageLink
                Else
                    FinalLink = PageLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                ' Restores this page's own hidden-field value after the top menu's values were
                ' used to build the link.
                HdnPageQryStrVal.Value = strMnuIdSesIdau
                MstrRow = Nothing
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" & FinalLink & "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strScript)
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub
    '*************************************************************************************************************
    '*************************************************************************************************************
    ' Class Name :UL_FRWBusnsRulesEnt_View.aspx.vb
    ' Module     : WF_BusinessRulesEntity
    ' Description: This Method is to Update the collection of Screen Entity Variables
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub AsgnEntColintoStorage()
        Try
            Dim LsScrId As String
            ' The session key is the screen id plus a suffix. For screen id "S5" the collection is
            ' stored as "S5EntColl", so each screen keeps its own set.
            LsScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(LsScrId & "EntColl") Is Nothing Then
                Session.Add(LsScrId & "EntColl", ColnEntVar)
            Else
                Session(LsScrId & "EntColl") = ColnEntVar
            End If

        Catch ex As Exception
            Throw

        End Try
    End Sub
    '*************************************************************************************************************
    '*************************************************************************************************************
    ' Class Name :UL_FRWBusnsRulesEnt_View.aspx.vb
    ' Module     : WF_BusinessRulesEntity
    ' Description: This Method is to get the value of Collection of Screen Entity Variables
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub GetEntColFrmStorage()
        Try
            Dim LsScrId As String
            LsScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Reuses the stored collection when one exists. Otherwise, on a first visit or after
            ' the navigate-up branch cleared it, the variables are rebuilt from session and
            ' hidden-field values.
            If Not Session(LsScrId & "EntColl") Is Nothing Then
                ColnEntVar = Session(LsScrId & "EntColl")
            Else
                procInitEntVar()
            End If

        Catch ex As Exception
            Throw

        End Try
    End Sub

    '*************************************************************************************************************
    '*************************************************************************************************************
    ' Class Name : UL_FRWBusnsRulesEnt_View.aspx.vb
    ' Module     : WF_BusinessRulesEntity
    ' Description: This Method is to Update the value of Dsfields
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim LsScrId As String
            ' dsFlds is stored per screen under the screen id plus "Dsflds", for example
            ' "S5Dsflds".
            LsScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(LsScrId & "Dsflds") Is Nothing Then
                Session.Add(LsScrId & "Dsflds", dsFlds)
            Else
                Session(LsScrId & "Dsflds") = dsFlds
            End If

        Catch ex As Exception
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Loads this screen's stored field dataset into dsFlds. When nothing is stored, dsFlds is left
    ''' unchanged.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim LsScrId As String
            LsScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(LsScrId & "Dsflds") Is Nothing Then
                dsFlds = Session(LsScrId & "Dsflds")
            End If


        Catch ex As Exception
            Throw

        End Try
    End Sub
    '*************************************************************************************************************
    '*************************************************************************************************************
    ' Class Name  : UL_FRWBusnsRulesEnt_View.aspx.vb
    ' Module      : BusinessRulesEntity
    ' Description : This Method is to Update the Browser Settings
    '*************************************************************************************************************
    '*************************************************************************************************************
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language is preferred, and the branch default language is the fallback.
            ' strlang is also what the handlers pass when building error messages.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            '=================================================
            'This code to Set User prefered Date Format
            '==================================================
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The panel shows the server's current date, while tdBusDt shows the business date
            ' from the session. The two can differ.
            sbDatePnl.InnerText = Now.Date

            'This method to update RecModifyStatus
            Call FnRecModifyStatus(False)
            ' SCRTYP sets the screen type that btnHdnErrMsg_ServerClick compares with "V".
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw

        End Try
    End Sub



End Class
End Namespace
