#Region "Directives"

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AjaxControlToolkit
Imports WELNONOFRW
Imports TTDateWeb
Imports VeldeTec.WELNONO

#End Region

Namespace WELNONO

 Partial Public Class UL_FRWBusnsRuleLink_Add
    Inherits System.Web.UI.Page
 
    'Page Specific Information

#Region "Page Level Procedures & Functions"

#Region "Initialise Entity Collection"
    ''' <summary>
    ''' Builds ColnEntVar as an array of Collections, one per named value, each holding the value
    ''' under key "INNERTEXT" and its name under key "NAME". GetEntColFrmStorage calls this only
    ''' when no collection is stored in Session for the current screen. Names such as evRecStatus,
    ''' evModifiedBy and evTaskName are the same ones ProcCancelAction passes to FnChangeColValues.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' A bound of 23 gives 24 slots, 0 to 23, one for each block below. Adding a value
            ' means raising this bound. ReDim without Preserve discards whatever the array held
            ' before.
            ReDim ColnEntVar(23)

            Dim colVar0 As New Collection
            ' A Collection rejects a second Add with the same key. Each new Collection therefore
            ' gets exactly one "INNERTEXT" and one "NAME".
            colVar0.Add(Session.Item("evUsrId"), "INNERTEXT")
            colVar0.Add("evUsrId", "NAME")
            ColnEntVar(0) = colVar0

            Dim colVar1 As New Collection
            colVar1.Add(Session.Item("evJobRole"), "INNERTEXT")
            colVar1.Add("evJobRole", "NAME")
            ColnEntVar(1) = colVar1

            Dim colVar2 As New Collection
            colVar2.Add(Session.Item("evLogDt"), "INNERTEXT")
            colVar2.Add("evLogDt", "NAME")
            ColnEntVar(2) = colVar2

            Dim colVar3 As New Collection
            colVar3.Add(Session.Item("evLogTime"), "INNERTEXT")
            colVar3.Add("evLogTime", "NAME")
            ColnEntVar(3) = colVar3

            Dim colVar4 As New Collection
            ' Parts of the pipe-separated hidden query value: 1 is the menu id and 2 is the screen
            ' id. Part 4, used for evAccessRights, is the access rights. This is the same order
            ' ProcMainPgOpenAction reads them in.
            colVar4.Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            colVar4.Add("evMnuId", "NAME")
            ColnEntVar(4) = colVar4 'get from querystring ( gInputSets("MId") )

            Dim colVar5 As New Collection
            colVar5.Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            colVar5.Add("evScrId", "NAME")
            ColnEntVar(5) = colVar5 'get from querystring ( gInputSets("ScrId") )

            Dim colVar6 As New Collection
            colVar6.Add("Z", "INNERTEXT")
            colVar6.Add("evOprtnTag", "NAME")
            ColnEntVar(6) = colVar6 'ie.ADD  operation

            Dim colVar7 As New Collection
            colVar7.Add("", "INNERTEXT")
            colVar7.Add("evRecStatus", "NAME")
            ColnEntVar(7) = colVar7

            Dim colVar8 As New Collection
            colVar8.Add("", "INNERTEXT")
            colVar8.Add("evTaskName", "NAME")
            ColnEntVar(8) = colVar8  'Task Name assign here ( supply only if task added; not required for non task related forms )

            Dim colVar9 As New Collection
            colVar9.Add(Session.Item("evBrId"), "INNERTEXT")
            colVar9.Add("evBrId", "NAME")
            ColnEntVar(9) = colVar9

            Dim colVar10 As New Collection
            colVar10.Add(Session.Item("evBrName"), "INNERTEXT")
            colVar10.Add("evBrName", "NAME")
            ColnEntVar(10) = colVar10

            Dim colVar11 As New Collection
            colVar11.Add(Session.Item("evBusnsDt"), "INNERTEXT")
            colVar11.Add("evBusnsDt", "NAME")
            ColnEntVar(11) = colVar11

            Dim colVar12 As New Collection
            colVar12.Add(Session.Item("evBrCyId"), "INNERTEXT")
            colVar12.Add("evBrCyId", "NAME")
            ColnEntVar(12) = colVar12

            Dim colVar13 As New Collection
            colVar13.Add(Session.Item("evBrDefLangId"), "INNERTEXT")
            colVar13.Add("evBrDefLangId", "NAME")
            ColnEntVar(13) = colVar13

            Dim colVar14 As New Collection
            colVar14.Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT")
            colVar14.Add("evAccessRights", "NAME")
            ColnEntVar(14) = colVar14

            Dim colVar15 As New Collection
            colVar15.Add(Session.Item("evDateTime"), "INNERTEXT")
            colVar15.Add("evDateTime", "NAME")
            ColnEntVar(15) = colVar15

            Dim colVar16 As New Collection
            colVar16.Add(Session.Item("evUsrBrwLang"), "INNERTEXT")
            colVar16.Add("evUsrBrwLang", "NAME")
            ColnEntVar(16) = colVar16

            Dim colVar17 As New Collection
            ' The ASP.NET session id serves as the per-user unique value, so every page in one
            ' session gets the same evGenUniqueID.
            colVar17.Add(Session.SessionID, "INNERTEXT")
            colVar17.Add("evGenUniqueID", "NAME")
            ColnEntVar(17) = colVar17

            Dim colVar18 As New Collection
            colVar18.Add("", "INNERTEXT")
            colVar18.Add("evOMSplValue", "NAME")
            ColnEntVar(18) = colVar18

            Dim colVar19 As New Collection
            colVar19.Add("", "INNERTEXT")
            colVar19.Add("evOMSessionValue", "NAME")
            ColnEntVar(19) = colVar19

            Dim colVar20 As New Collection
            colVar20.Add(Session.Item("evCmpName"), "INNERTEXT")
            colVar20.Add("evCmpName", "NAME")
            ColnEntVar(20) = colVar20

            Dim colVar21 As New Collection
            colVar21.Add("", "INNERTEXT")
            colVar21.Add("evRecModifiedStatus", "NAME")
            ColnEntVar(21) = colVar21  'Record Modified Status  (RecOprnMsg.XML) 0 - Two users loaded OK, 1 - A.Usr Deleted the record before B,                                                               ' 2 - B.Usr Modified the record before A                                                               ' 3 - A and B Usr Modified at same time
            Dim colVar22 As New Collection
            colVar22.Add("", "INNERTEXT")
            colVar22.Add("evModifiedBy", "NAME")
            ColnEntVar(22) = colVar22  'This information should be displayed by call FnRecModifyStatus procedure with error message in ToolBarTxtBox "Record modified by User ID on date"

            Dim colVar23 As New Collection
            colVar23.Add("", "INNERTEXT")
            colVar23.Add("evModifiedDate", "NAME")
            ColnEntVar(23) = colVar23

        Catch
            Throw
        End Try
    End Sub

#End Region

#Region "Related to Action Buttons"

    ''' <summary>
    ''' Finds the menu one level up and registers a client script that navigates to it. ProcBtnClose
    ''' follows the same steps against the top menu.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim dsMenu As New DataSet
            Dim drMenu As DataRow
            Dim strMenuId, strMenuPath, strLinkUrl, StrHdnVal As String
            ' The first argument joins the screen id, the user id and the time of day, so repeated
            ' clicks pass different strings.
            dsMenu = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                ' The hidden value is swapped for the target menu's
                ' "MId|ScrId|MenuPath|AccessRights" so FnRetPageHdnVal can read parts 1 to 4 of
                ' the target while building the link. The page's own value is restored afterwards.
                StrHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim
                strMenuId = FnChkDBNull(drMenu("link"), "String").Trim
                strMenuPath = FnChkDBNull(drMenu("MnuType"), "String").Trim
                ' A MnuType of "M" uses the link as it stands. Any other type gets the query
                ' string. For example, link X.aspx, MId M2, ScrId S2, path "A B" and rights R give
                ' X.aspx?ACR=R&MID=M2&SCR=S2&MPT=A+B.
                If strMenuPath = "M" Then
                    strLinkUrl = strMenuId
                Else
                    strLinkUrl = strMenuId + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                ' Restoring the saved value keeps later FnRetPageHdnVal calls in this request
                ' reading this page's own menu, screen, path and rights.
                HdnPageQryStrVal.Value = StrHdnVal
                drMenu = Nothing
                Dim strScript As String
                ' The link goes inside a single-quoted JavaScript string passed to FnLinkUp. The
                ' "UpMenu" key keeps this script apart from the "CloseMenu" script in
                ' ProcBtnClose.
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLinkUrl + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors ProcBtnUp but asks for the top menu instead of the parent, then navigates there
    ''' through FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim dsMenu As New DataSet
            Dim drMenu As DataRow
            Dim strMenuId, strMenuPath, strLinkUrl, StrHdnVal As String
            dsMenu = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session.Item("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session.Item("evUsrId"), Session.Item("evJobRole"))
            If dsMenu.Tables.Count > 0 Then
                drMenu = dsMenu.Tables(0).Rows(0)
                StrHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenu("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenu("AccessRights"), "String").Trim
                strMenuId = FnChkDBNull(drMenu("link"), "String").Trim
                strMenuPath = FnChkDBNull(drMenu("MnuType"), "String").Trim
                If strMenuPath = "M" Then
                    strLinkUrl = strMenuId
                Else
                    strLinkUrl = strMenuId + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If
                HdnPageQryStrVal.Value = StrHdnVal
                drMenu = Nothing
                Dim strScript As String
                strScript = "<SCRIPT language='javascript'>FnLinkUp('" + strLinkUrl + "')</SCRIPT>"
                ' A separate startup script key lets this registration stand even if an "UpMenu"
                ' script was registered in the same request.
                RegisterStartupScript("CloseMenu", strScript)
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "Related to Page"

    ''' <summary>
    ''' Stores the entity collection in Session under the screen id followed by "EntColl", so each
    ''' screen keeps its own copy. ProcMainPgOpenAction calls this before redirecting so the opened
    ''' page can read it.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim StrPrfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches leave the current ColnEntVar array stored under the same key.
            If Session.Item(StrPrfx + "EntColl") Is Nothing Then
                Session.Add(StrPrfx + "EntColl", ColnEntVar)
            Else
                Session.Item(StrPrfx + "EntColl") = ColnEntVar
            End If

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reads back what AsgnEntColintoStorage stored for this screen.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim StrPrfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrPrfx + "EntColl") IsNot Nothing Then
                ColnEntVar = Session.Item(StrPrfx + "EntColl")
            Else
                ' When nothing is stored for this screen, a fresh collection is built from Session
                ' and the hidden query value instead.
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores dsFlds in Session under the screen id followed by "Dsflds". This pairs with
    ''' GetDsfldsFrmSession, and ProcMainPgOpenAction calls both store routines together.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim StrPrfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrPrfx + "Dsflds") Is Nothing Then
                Session.Add(StrPrfx + "Dsflds", dsFlds)
            Else
                Session.Item(StrPrfx + "Dsflds") = dsFlds
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetEntColFrmStorage, there is no fallback here. When nothing is stored, dsFlds keeps
    ''' whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Try
            Dim StrPrfx As String = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session.Item(StrPrfx + "Dsflds") IsNot Nothing Then
                ' The stored DataSet object itself is assigned to dsFlds. Changes made to it in
                ' this request are therefore seen by the Session entry.
                dsFlds = Session.Item(StrPrfx + "Dsflds")
            End If
        Catch
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes per-request values: the display language, the business and server dates, and
    ''' StrScrType.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The browser language wins. The branch default language is used only when no browser
            ' language is in Session.
            If Not IsNothing(Session.Item("evUsrBrwLang")) Then
                strlang = Session.Item("evUsrBrwLang")
            Else
                strlang = Session.Item("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session.Item("evBusnsDt")
            sbDatePnl.InnerText = Now().Date

            FnRecModifyStatus(False)

            ' StrScrType comes from the SCRTYP query value. ProcMainPgOpenAction passes it on as
            ' SCRTYP when it redirects.
            StrScrType = Request.QueryString("SCRTYP")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the header fields from parts 1 to 3 of the hidden query value and from Session. Hidden
    ''' fields HdnMenuID and HdnScreenID keep the menu and screen ids on the page.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session.Item("evBnkName") & "-" & Session.Item("evBrName")
            LBLCmpName.Text = Session.Item("evCmpName")
            tdPrdDesc.InnerText = Session.Item("evPrdDesc")
            sbUsrPnl.InnerText = Session.Item("evUsrId") & "[" & Session.Item("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

#End Region

#End Region

#Region "Transaction Actions"

    ''' <summary>
    ''' Saves as draft. Like the other transaction actions, a result of "-1" means success; anything
    ''' else shows the message page with the current toolbar action and stops.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim strReturn As Object = FnSaveValues()
            ' Returning early leaves the fields, toolbar string and clear flags as they were, so
            ' the user can correct and retry.
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ' After a successful save both flags are True, so a later Clear empties key and
            ' non-key fields. Approval, Reject and Confirm do the same.
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("F", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history values and shows them with the buttons enabled. Both clear flags are False, so
    ''' a later Clear keeps what was loaded.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim strReturn As Object = FnGetHistoryValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, True)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads a saved draft. FnShowNonKeyFlds gets (True, True) here, as in ProcEditAction, where
    ''' history passes (False, True).
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim strReturn As Object = FnGetDraftValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(True, True)
            FnEnableBtnCtls(True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads unauthorised values. Key fields are then disabled, so the loaded key cannot be changed
    ''' before the next action.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim strReturn As Object = FnGetUnauthorised()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = False
            ViewState("ClrNonKeyFlds") = False
            FnShowNonKeyFlds(False, False)
            ' Key and sub-key controls are disabled while the buttons stay enabled. Focus then
            ' goes to txtGetIt.
            FnEnableKeyCtls(False)
            FnEnableSubKeyCtls(False)
            FnEnableBtnCtls(True)
            SetFocus("txtGetIt")
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Approves through FnSaveValues, then shows the message page with action code "AP". "-1" is
    ''' written to HdnErrMsgTxt before the success message.
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim strReturn As Object = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            ' The code passed here tells the actions apart: "F" for draft, "AP" approval, "R"
            ' reject, "CN" confirm, "E" execute, "D" delete.
            FnShowMsgPage("AP", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcApprovalAction but reports with code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim strReturn As Object = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("R", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcApprovalAction but reports with code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim strReturn As Object = FnSaveValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            ViewState("ClrKeyFlds") = True
            ViewState("ClrNonKeyFlds") = True
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("CN", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Executes through FnExecuteValues. This action neither reloads fields from the DataSet nor
    ''' changes the toolbar string or clear flags, so those keep their earlier values.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim strReturn As Object = FnExecuteValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            ' "-1" in HdnErrMsgTxt goes together with the success message page, as in the other
            ' actions that succeed.
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("E", True)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prints by taking the report URL from the first row of TBLCONTROLDEF in dsFlds.
    ''' ProcGenerateRpt then opens it in a new window, doubling any backslashes first.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim strReturn As Object = FnPrintValues()
            Dim drMyRow As DataRow
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            ' This row is read only after FnPrintValues returned "-1", so the table is looked up
            ' only on success.
            drMyRow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
            ProcGenerateRpt(drMyRow("URL"))
            drMyRow = Nothing
            FnFocusToFirstCtl()
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Deletes through FnDeleteValues, reloads the fields and reports with code "D". The clear
    ''' flags are left as they were before the delete.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim strReturn As Object = FnDeleteValues()
            If strReturn <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False) : Exit Sub
            End If
            FnRetriveFromDs()
            HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
            HdnErrMsgTxt.Value = "-1"
            FnShowMsgPage("D", True)
        Catch
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
