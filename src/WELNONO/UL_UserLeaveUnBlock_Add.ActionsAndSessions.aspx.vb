#Region "Imports"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports TTDataAccess
Imports OM_SysAdmin
Imports WELNONOFRW.FRW
Imports WELNONO.FRW
Imports WELNONOFRW.FRW.Globals
Imports System.Web.HttpServerUtility
Imports System.Math
Imports System.String
Imports System.Convert
Imports System.DateTime
Imports TTDateWeb
Imports System.Drawing
Imports WELNONO.THEME.CLASSES.GeneralServices
Imports WELNONO.LOG_SysAdmin.Collections
Imports DAL_SysAdmin
#End Region

Namespace WELNONO
Partial Public Class UL_UserLeaveUnBlock_Add
    Inherits System.Web.UI.Page
#Region "Entity Variable Names"


#End Region

#Region "Page Unload"

    ''' <summary>
    ''' Sets each page-level field listed here to Nothing once the page unloads. Session entries
    ''' written by AsgnEntColintoStorage and AsgnDsfldsintoSession are left alone, so the entity
    ''' collection and dataset are still there on the next postback.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            'Kill all global class variables explicitly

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
            ' A failure while clearing is published and turned into a message stored in
            ' Session("TTErrMsg"), and the user is sent to the shared error page. If the failure
            ' comes after strlang was cleared, the message is built with strlang as Nothing.
            WELNONOFRW.FRW.TTErrorHandler.ExceptionManager.Publish(ex)
            Session("TTErrMsg") = WELNONOFRW.FRW.TTErrorHandler.TTException.GetErrMsg(Err.Number, Err.Description, strlang, ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub
#End Region

#Region "Initialise Entity Values"

    ''' <summary>
    ''' Builds the 24 entity entries, since ReDim 23 gives indices 0 to 23. Each entry is a
    ''' Collection holding its value under the key "INNERTEXT" and its entity name under "NAME".
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection()
            ' Most values come straight from session. A session key that was never set returns
            ' Nothing, so the entry's INNERTEXT is then Nothing.
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT")
            ColnEntVar(0).Add("evUsrId", "NAME")

            ColnEntVar(1) = New Collection()
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT")
            ColnEntVar(1).Add("evJobRole", "NAME")

            ColnEntVar(2) = New Collection()
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT")
            ColnEntVar(2).Add("evLogDt", "NAME")

            ColnEntVar(3) = New Collection()
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT")
            ColnEntVar(3).Add("evLogTime", "NAME")

            ColnEntVar(4) = New Collection()
            ' Fields in HdnPageQryStrVal are read by position. Field 1 is the menu ID, 2 the
            ' screen ID and 4 the access rights, which is the order ProcBtnUp writes them in.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection()
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection()
            ' The operation tag starts as "Z", the same value ProcRetKeyFldValFrmSes gives ToolTxt
            ' when no action is passed.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection()
            ' The status, task and modification entries start empty. FnRetriveFromDs reads
            ' evRecStatus, evRecModifiedStatus, evModifiedBy and evModifiedDate through
            ' FnRtnColValue for the status bar after a reply fills them.
            ColnEntVar(7).Add("", "INNERTEXT")
            ColnEntVar(7).Add("evRecStatus", "NAME")

            ColnEntVar(8) = New Collection()
            ColnEntVar(8).Add("", "INNERTEXT")
            ColnEntVar(8).Add("evTaskName", "NAME")

            ColnEntVar(9) = New Collection()
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT")
            ColnEntVar(9).Add("evBrId", "NAME")

            ColnEntVar(10) = New Collection()
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT")
            ColnEntVar(10).Add("evBrName", "NAME")

            ColnEntVar(11) = New Collection()
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT")
            ColnEntVar(11).Add("evBusnsDt", "NAME")

            ColnEntVar(12) = New Collection()
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT")
            ColnEntVar(12).Add("evBrCyId", "NAME")

            ColnEntVar(13) = New Collection()
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT")
            ColnEntVar(13).Add("evBrDefLangId", "NAME")

            ColnEntVar(14) = New Collection()
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection()
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection()
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection()
            ' The session ID gives each browser session its own evGenUniqueID.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT")
            ColnEntVar(17).Add("evGenUniqueID", "NAME")

            ColnEntVar(18) = New Collection()
            ColnEntVar(18).Add("", "INNERTEXT")
            ColnEntVar(18).Add("evOMSplValue", "NAME")

            ColnEntVar(19) = New Collection()
            ColnEntVar(19).Add("", "INNERTEXT")
            ColnEntVar(19).Add("evOMSessionValue", "NAME")

            ColnEntVar(20) = New Collection()
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT")
            ColnEntVar(20).Add("evCmpName", "NAME")

            ColnEntVar(21) = New Collection()
            ColnEntVar(21).Add("", "INNERTEXT")
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME")

            ColnEntVar(22) = New Collection()
            ColnEntVar(22).Add("", "INNERTEXT")
            ColnEntVar(22).Add("evModifiedBy", "NAME")

            ColnEntVar(23) = New Collection()
            ColnEntVar(23).Add("", "INNERTEXT")
            ColnEntVar(23).Add("evModifiedDate", "NAME")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Button Up Link"

    Private Sub ProcBtnUp()
        Try
            Dim dsMenu As DataSet
            dsMenu = New DataSet
            ' The first argument joins screen ID, user ID and time of day. For example, screen
            ' "S1", user "U1" at 10:15:30.5 gives "S1U110:15:30.5000000", so successive calls pass
            ' different strings. Only the first row of the first returned table is used.
            dsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + CType(Now.TimeOfDay.ToString, String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))
            Dim strLink As String
            Dim strhref As String
            Dim drMenu As DataRow
            Dim strMnuDes As String
            Dim msg As String
            Dim strURL As String
            ' Only the table count is checked. If the first table is empty, Rows(0) throws and the
            ' exception is rethrown to the caller.
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                ' The page's own values are saved because the next lines overwrite
                ' HdnPageQryStrVal with the target menu's MId|ScrId|MenuPath|AccessRights so
                ' FnRetPageHdnVal can read them. The saved text must be restored after the link is
                ' built, or the page would keep the other menu's IDs.
                strURL = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim

                strLink = FnChkDBNull(drMenu("link"), "String").Trim
                strMnuDes = FnChkDBNull(drMenu("MnuType"), "String").Trim
                ' Menu type "M" uses the link unchanged. Any other type gets the target's rights,
                ' menu, screen and path as a query string, and only the path is URL-encoded. For
                ' example, link "A.aspx", rights "F", menu "7", screen "S2" and path "Admin >
                ' Users" give "A.aspx?ACR=F&MID=7&SCR=S2&MPT=Admin+%3e+Users".
                If strMnuDes = "M" Then
                    strhref = strLink
                Else
                    strhref = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = strURL
                drMenu = Nothing
                ' The link sits inside single quotes in a startup script that calls the client
                ' function FnLinkUp. The "UpMenu" key means a second registration in the same
                ' response is ignored.
                msg = "<SCRIPT language='javascript'>FnLinkUp('" + strhref + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", msg)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Button Close Link"

    Private Sub ProcBtnClose()
        Try
            Dim dsMenu As DataSet
            dsMenu = New DataSet
            ' Same steps as ProcBtnUp, except the row comes from FnGetTopMenuDetl and the script
            ' is registered under "CloseMenu". Both scripts can therefore be emitted in one
            ' response, and both navigate through FnLinkUp.
            dsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + CType(Now.TimeOfDay.ToString, String), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), CType(Session("evUsrId"), String), CType(Session("evJobRole"), String))
            Dim strLink As String
            Dim strhref As String
            Dim drMenu As DataRow
            Dim strMnuDes As String
            Dim msg As String
            Dim strURL As String
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                strURL = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim

                strLink = FnChkDBNull(drMenu("link"), "String").Trim
                strMnuDes = FnChkDBNull(drMenu("MnuType"), "String").Trim
                If strMnuDes = "M" Then
                    strhref = strLink
                Else
                    strhref = strLink + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))

                End If
                HdnPageQryStrVal.Value = strURL
                drMenu = Nothing

                msg = "<SCRIPT language='javascript'>FnLinkUp('" + strhref + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", msg)

            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Assign EntCol Session Value"
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strSessName As String
            ' The session key is the screen ID plus "EntColl", for example "S2EntColl", so each
            ' screen keeps its own entity collection. Both branches store the same object, and Add
            ' is used only when the key is new.
            strSessName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strSessName & "EntColl") Is Nothing Then
                Session.Add(strSessName & "EntColl", ColnEntVar)
            Else
                Session(strSessName & "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Get EntCol From Session Value"
    Private Sub GetEntColFrmStorage()

        Dim strSessName As String
        Try
            strSessName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When nothing is stored for this screen, a fresh collection is built but not saved.
            ' AsgnEntColintoStorage has to be called to keep it.
            If Session(strSessName & "EntColl") Is Nothing Then
                procInitEntVar()
            Else
                ColnEntVar = Session(strSessName & "EntColl")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Assign DsFlds into Session Value"
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strSessName As String
            ' Stored under the screen ID plus "Dsflds", for example "S2Dsflds", next to the entity
            ' collection.
            strSessName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strSessName & "Dsflds") Is Nothing Then
                Session.Add(strSessName & "Dsflds", dsFlds)
            Else
                Session(strSessName & "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Get Dsflds From Session Value"
    Private Sub GetDsfldsFrmSession()

        Dim strSessName As String
        Try
            strSessName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When nothing is stored, dsFlds keeps its current value, so FnInitDataset must
            ' already have run. FnAssignToDataset and FnRetriveFromDs index row 0 of its first
            ' table.
            If Not (Session(strSessName & "Dsflds") Is Nothing) Then
                dsFlds = Session(strSessName & "Dsflds")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Refresh Session Values"

    Private Sub ProcRefreshSessions()
        Try
            ' The browser language takes priority over the branch default. strlang is also the
            ' language used when building error messages.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now.Date carries a midnight time, and VB's date-to-string conversion drops a
            ' midnight time, so only today's date is shown.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Assign fields and control into storage"

    Private Sub ProcAsgnEntValues()
        Try

            ' Field 1 of the page values goes to the menu hidden field, field 2 to the screen
            ' hidden field, and field 3, the menu path, to the header.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' Bank and branch are joined with a hyphen, for example "Bank-Main". The user panel
            ' below shows "user[role]".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = CType(Session("evCmpName"), String)
            tdPrdDesc.InnerText = Session("evPrdDesc")
            HDNOprBrID.Value = CType(Session("evBrID"), String)
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Draft Action"

    ''' <summary>
    ''' FnSaveValues returns the first element of the server reply, and "-1" is the success value,
    ''' compared late-bound on an Object. Any other value shows the message page for the current
    ''' ToolTxt action. On success the controls are refilled from the reply, both clear flags are
    ''' set in ViewState, HdnErrMsgTxt becomes "-1" and the "N" message is shown.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnSaveValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Get History Action"

    ''' <summary>
    ''' A history fetch keeps the returned values on screen. Both clear flags are False, and
    ''' FnShowNonKeyFlds(False, True) disables the detail controls, enables the key controls and
    ''' moves focus to TXTUsrID.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnGetHistoryValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Get Draft Action"

    ''' <summary>
    ''' Differs from the history fetch only in FnShowNonKeyFlds(True, True). The fetched draft stays
    ''' editable, the key controls are locked and focus goes to TXTUsrName.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnGetDraftValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Get UnAuthorised Action"

    Private Sub ProcGetUnauthorised()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnGetUnauthorised()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                ' Order matters here. FnShowNonKeyFlds(False, False) disables the detail controls
                ' but enables the key controls, and the next two calls disable the key controls
                ' again. An unauthorised record therefore ends with detail and key controls all
                ' disabled and no focus set.
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Approval Action"

    ''' <summary>
    ''' Same steps and server call as ProcDraftAction.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnSaveValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Reject Action"

    ''' <summary>
    ''' Same steps and server call as ProcDraftAction.
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnSaveValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Confirm Action"

    ''' <summary>
    ''' Same steps and server call as ProcDraftAction.
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnSaveValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Execute Action"

    ''' <summary>
    ''' On success the controls are not refilled from the reply and the clear flags keep their
    ''' earlier values, so the posted values stay on screen. The "E" message is shown instead of
    ''' "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strFnSaveVal As Object
            strFnSaveVal = FnExecuteValues()
            If strFnSaveVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Delete Action"

    ''' <summary>
    ''' On success the controls are refilled from the reply and "N" is shown. Unlike a save, the
    ''' clear flags in ViewState are left unchanged.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strFnDeleteVal As Object
            strFnDeleteVal = FnDeleteValues()
            If strFnDeleteVal <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
