Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System
Imports System.Resources

Imports WELNONOFRW.FRW.SystemFramework
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.TTErrorHandler.ExceptionManager
Imports WELNONOFRW.FRW.TTErrorHandler.TTException
Imports WELNONOFRW.FRW.TTAuditTrail
Imports WELNONO.SAM.OM
Imports WELNONO.DAL_WELNONO
Imports OM_SysAdmin.DAL.OM_SysAdmin
Imports DAL_SysAdmin.Sysadmin
Imports WELNONO.SAM
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTFunctions



Namespace WELNONO

Partial Public Class UL_UIMapping_View
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs the page's per-request plumbing: screen context lives in HdnPageQryStrVal as
    ''' pipe-separated menu id, screen id, menu path and access rights, and FnRetPageHdnVal reads
    ''' these back by position. Entity variables are held in a 24-slot array of name/value
    ''' Collections built from session and that field. That array and the field DataSet are kept in
    ''' session per screen, keyed by the screen id, so the hidden field must be correct before the
    ''' storage helpers run. Toolbar action handlers call a save, fetch, execute or delete function
    ''' and branch on whether it returned "-1". Up and close navigation look up a menu row, build
    ''' its URL and emit a startup script, and unload releases the page's fields.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        Try
            ' Each page-level field is released when the page unloads; any exception here is
            ' published and turned into the shared error page redirect.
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
            blnHasChildPage = Nothing
            StrOpenPageName = Nothing
            StrAddPageName = Nothing
        Catch Ex As Exception
            Publish(Ex)
            Session("TTErrMsg") = GetErrMsg(Err.Number, Err.Description, strlang, Ex)
            Response.Redirect("/Includes/TTErrPage.aspx")
        End Try
    End Sub


#Region "Procedure used to initialise the entity variables"
    ''' <summary>
    ''' Builds ColnEntVar from scratch: each slot is a Collection holding the value under key
    ''' "INNERTEXT" and the variable name under key "NAME", so a lookup by name can pair the two.
    ''' Values come from session, from positions 1, 2 and 4 of HdnPageQryStrVal, from the session
    ''' id, or are fixed defaults.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim without Preserve discards any earlier array, giving indexes 0 to 23; adding a
            ' slot means raising this bound too.
            ReDim ColnEntVar(23)

            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(0).Add("evUsrId", "NAME", Nothing, Nothing)

            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(1).Add("evJobRole", "NAME", Nothing, Nothing)

            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(2).Add("evLogDt", "NAME", Nothing, Nothing)

            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(3).Add("evLogTime", "NAME", Nothing, Nothing)

            ColnEntVar(4) = New Collection
            ' Position 1 of the hidden field is read as the menu id, position 2 below as the
            ' screen id and position 4 as access rights, matching the order ProcBtnUp writes them.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(4).Add("evMnuId", "NAME", Nothing, Nothing)

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(5).Add("evScrId", "NAME", Nothing, Nothing)

            ColnEntVar(6) = New Collection
            ' The operation tag starts as "Z"; btnHdnErrMsg later replaces it through
            ' FnChangeColValues with the previous toolbar action.
            ColnEntVar(6).Add("Z", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(6).Add("evOprtnTag", "NAME", Nothing, Nothing)

            ColnEntVar(7) = New Collection
            ' Status, task and modification slots start as empty strings here.
            ColnEntVar(7).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(7).Add("evRecStatus", "NAME", Nothing, Nothing)

            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(8).Add("evTaskName", "NAME", Nothing, Nothing)

            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(9).Add("evBrId", "NAME", Nothing, Nothing)

            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(10).Add("evBrName", "NAME", Nothing, Nothing)

            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(11).Add("evBusnsDt", "NAME", Nothing, Nothing)

            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(12).Add("evBrCyId", "NAME", Nothing, Nothing)

            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(13).Add("evBrDefLangId", "NAME", Nothing, Nothing)

            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(14).Add("evAccessRights", "NAME", Nothing, Nothing)

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(15).Add("evDateTime", "NAME", Nothing, Nothing)

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", Nothing, Nothing)

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id is this slot's value, so it is the same for every screen in
            ' one browser session.
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", Nothing, Nothing)
            ColnEntVar(17).Add("evGenUniqueID", "NAME", Nothing, Nothing)

            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(18).Add("evOMSplValue", "NAME", Nothing, Nothing)

            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(19).Add("evOMSessionValue", "NAME", Nothing, Nothing)

            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", Nothing, Nothing)
            ColnEntVar(20).Add("evCmpName", "NAME", Nothing, Nothing)

            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", Nothing, Nothing)

            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(22).Add("evModifiedBy", "NAME", Nothing, Nothing)

            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", Nothing, Nothing)
            ColnEntVar(23).Add("evModifiedDate", "NAME", Nothing, Nothing)

        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Function to process Up View Action"
    ''' <summary>
    ''' Looks up the parent menu entry for the current menu and screen and sends the browser there
    ''' through a client-side FnLinkUp call. Nothing is emitted when the returned DataSet has no
    ''' tables; if the first table has no rows, Rows(0) throws and the exception reaches the caller.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsFldsUp As DataSet
            Dim dbLinkUp As String
            Dim dbCmd As String
            Dim dbstrScript As String
            Dim btnType As String
            dsFldsUp = New DataSet
            ' The first argument joins screen id, user id and the current time of day; the others
            ' are menu id, user id and job role.
            dsFldsUp = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsFldsUp.Tables.Count > 0 Then
                Dim dsRowUp As DataRow
                dsRowUp = dsFldsUp.Tables(0).Rows(0)
                Dim LocalHdnPageQryStrVal As String
                ' The hidden field is overwritten with the target row's
                ' MId|ScrId|MenuPath|AccessRights so the positional reads below return the
                ' target's values; the original is kept here and put back afterwards.
                LocalHdnPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dsRowUp.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowUp.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowUp.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowUp.Item("AccessRights"), "String").Trim
                dbLinkUp = FnChkDBNull(dsRowUp.Item("link"), "String").Trim
                btnType = FnChkDBNull(dsRowUp.Item("MnuType"), "String").Trim
                ' Menu type "M" uses the link unchanged. Otherwise the query string is appended,
                ' e.g. link "A.aspx", AccessRights "R", MId "10", ScrId "S5", MenuPath "Main Menu"
                ' gives "A.aspx?ACR=R&MID=10&SCR=S5&MPT=Main+Menu"; only the path is URL-encoded.
                If (btnType = "M") Then
                    dbCmd = dbLinkUp
                Else
                    dbCmd = dbLinkUp + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                ' Restoring matters because the session keys in the storage helpers and the header
                ' fields come from position 2 of this field; keeping the target's values would
                ' make later reads in this request use the wrong screen.
                HdnPageQryStrVal.Value = LocalHdnPageQryStrVal
                dsRowUp = Nothing
                dbstrScript = "<SCRIPT language='javascript'>FnLinkUp('" + dbCmd + "')</SCRIPT>"
                ' RegisterStartupScript emits a block once per key per request, so a second call
                ' with "UpMenu" in the same request adds no further navigation.
                RegisterStartupScript("UpMenu", dbstrScript)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Function to process Close View Action"
    ''' <summary>
    ''' Same flow as ProcBtnUp, including the swap and restore of the hidden field, but looks up the
    ''' top menu entry and registers under "CloseMenu", so up and close scripts do not share a key.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsFldsTop As DataSet
            Dim dbLinkTop As String
            Dim dbCmd As String
            Dim dbstrScript As String
            Dim btnType As String
            dsFldsTop = New DataSet
            dsFldsTop = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsFldsTop.Tables.Count > 0 Then
                Dim dsRowTop As DataRow
                dsRowTop = dsFldsTop.Tables(0).Rows(0)
                Dim LocalHdnPageQryStrVal As String
                LocalHdnPageQryStrVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(dsRowTop.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowTop.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowTop.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(dsRowTop.Item("AccessRights"), "String").Trim
                dbLinkTop = FnChkDBNull(dsRowTop.Item("link"), "String").Trim
                btnType = FnChkDBNull(dsRowTop.Item("MnuType"), "String").Trim
                If (btnType = "M") Then
                    dbCmd = dbLinkTop
                Else
                    dbCmd = dbLinkTop + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = LocalHdnPageQryStrVal
                dsRowTop = Nothing
                dbstrScript = "<SCRIPT language='javascript'>FnLinkUp('" + dbCmd + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", dbstrScript)
            End If
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to populate enntity variable collection into session"
    ''' <summary>
    ''' Stores ColnEntVar in session under the screen id from position 2 plus "EntColl", e.g. screen
    ''' "S5" gives key "S5EntColl", so each screen keeps its own entity variables across postbacks.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageName + "EntColl") Is Nothing Then
                Session.Add((StrPageName + "EntColl"), ColnEntVar)
            Else
                Session(StrPageName + "EntColl") = ColnEntVar
            End If

            Exit Sub
        Catch e As Exception
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to get entity variable collection from session"
    ''' <summary>
    ''' Reverse of AsgnEntColintoStorage: reuses the stored array when the key exists, otherwise
    ''' builds a fresh one with procInitEntVar, which is how a first visit to a screen gets its
    ''' defaults. HdnPageQryStrVal must already hold the current screen id, since the key comes from
    ''' it.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageName + "EntColl") IsNot Nothing Then
                ColnEntVar = Session(StrPageName + "EntColl")
            Else
                procInitEntVar()
            End If

            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to store dataset Fields in Session - Need to call after form load"
    ''' <summary>
    ''' Keeps dsFlds in session under the screen id plus "Dsflds", alongside the entity collection
    ''' key for the same screen.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(StrPageName + "Dsflds") Is Nothing Then
                Session.Add(StrPageName + "Dsflds", dsFlds)
            Else
                Session(StrPageName + "Dsflds") = dsFlds
            End If
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#End Region

#Region "Procedure to get dataset Fields in Session - Need to call before last fetch"
    Private Sub GetDsfldsFrmSession()
        Dim StrPageName As String
        Try
            StrPageName = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' When no stored DataSet exists for this screen, dsFlds is left as it already is
            ' rather than cleared.
            If Session(StrPageName + "Dsflds") IsNot Nothing Then
                dsFlds = Session(StrPageName + "Dsflds")
            End If
            Exit Sub
        Catch
            Throw
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills the page header from the hidden field and session: menu id, screen id and menu path
    ''' from positions 1 to 3, bank and branch joined by "-", and the user panel as user id with job
    ''' role in brackets, e.g. "U1" and "ADM" give "U1[ADM]".
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' A result of "-1" is the success path: fields are reloaded from the DataSet, both clear flags
    ''' are set in ViewState, HdnErrMsgTxt becomes "-1" and the message page shows with "N". Any
    ''' other result shows the message page for the current toolbar code instead.
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim DraftKey As Object
        Try
            DraftKey = FnSaveValues()
            ' DraftKey is an Object, so this comparison with a string is resolved at run time.
            If DraftKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values; on "-1" both clear flags are set False, so existing values stay, and
    ''' the buttons are enabled.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim dbHistoryKey As Object
        Try
            dbHistoryKey = FnGetHistoryValues()
            If dbHistoryKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcGetDraftAction()
        Dim dbGetDraftKey As Object
        Try
            dbGetDraftKey = FnGetDraftValues()
            If dbGetDraftKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                ' Passes True as the first argument where ProcGetHistoryAction passes False; the
                ' rest of this path is the same.
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fetches unauthorised values; on "-1" it also disables the key and sub-key controls while
    ''' enabling the buttons.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim GetUnauth As Object
        Try
            GetUnauth = FnGetUnauthorised()
            If GetUnauth <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = False
                Me.ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Identical to ProcDraftAction, including the call to FnSaveValues and the "N" message on
    ''' success; reject and confirm below follow the same flow.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Dim ApproveKey As Object
        Try
            ApproveKey = FnSaveValues()
            If ApproveKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRejectAction()
        Dim RejectKey As Object
        Try
            RejectKey = FnSaveValues()
            If RejectKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcConfirmAction()
        Dim ConfirmKey As Object
        Try
            ConfirmKey = FnSaveValues()
            If ConfirmKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()
                Me.ViewState("ClrKeyFlds") = True
                Me.ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Differs from the save actions: on "-1" nothing is reloaded, no clear flags are set, and the
    ''' message page is shown with "E" instead of "N".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim ExecuteKey As Object
        Try
            ExecuteKey = FnExecuteValues()
            If ExecuteKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcDeleteAction()
        Dim DeleteKey As Object
        Try
            DeleteKey = FnDeleteValues()
            If DeleteKey <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                ' After a delete returns "-1" the fields are reloaded, but the clear flags in
                ' ViewState are not changed here, so they keep whatever an earlier action left.
                FnRetriveFromDs()
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("N", True)
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes display values from session on each call. The language prefers the user's browser
    ''' language and falls back to the branch default only when that session entry is Nothing; an
    ''' empty string still counts as set.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now.Date is the server's current date, shown beside the business date from session,
            ' which can differ from it.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub


End Class

End Namespace
