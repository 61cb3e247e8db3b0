Imports DAL_SysAdmin
Imports OM_SysAdmin
Imports System.Data

Namespace WELNONO
Partial Public Class UL_SAM_sScreenTimeRstrct_Add
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Builds the 24 entity variables (indexes 0 to 23) in ColnEntVar. Each is a Collection holding
    ''' its value under the key "INNERTEXT" and its variable name under "NAME". Values come from
    ''' Session, from parts 1, 2 and 4 of HdnPageQryStrVal, from the session id, or are literals.
    ''' GetEntColFrmStorage calls this only when no stored collection exists for the screen.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
            ' ReDim sets the upper bound, so 23 gives 24 slots. An entry added below must raise
            ' this bound, or its index assignment throws.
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
            ' Parts 1 and 2 of HdnPageQryStrVal are the same menu and screen ids that
            ' ProcAsgnEntValues writes to HdnMenuID and HdnScreenID.
            ColnEntVar(4).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' evOprtnTag starts as the literal "Z", unlike the session-fed entries.
            ColnEntVar(6).Add("Z", "INNERTEXT")
            ColnEntVar(6).Add("evOprtnTag", "NAME")

            ColnEntVar(7) = New Collection
            ' evRecStatus, evTaskName and the three modified-status entries start blank. These are
            ' the names that ProcCancelAction resets through FnChangeColValues.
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
            ' Part 4 of HdnPageQryStrVal is also what ProcMainPgOpenAction sends as ACR in the
            ' redirect.
            ColnEntVar(14).Add(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4), "INNERTEXT")
            ColnEntVar(14).Add("evAccessRights", "NAME")

            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT")
            ColnEntVar(15).Add("evDateTime", "NAME")

            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT")
            ColnEntVar(16).Add("evUsrBrwLang", "NAME")

            ColnEntVar(17) = New Collection
            ' The ASP.NET session id, not a Session item, so this value is the same for every page
            ' in the user's session.
            ColnEntVar(17).Add(Me.Session.SessionID, "INNERTEXT")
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

        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the menu entry above this screen and registers a startup script that calls the
    ''' client FnLinkUp with that entry's link. Nothing is registered when the lookup returns no
    ''' tables.
    ''' </summary>
    Private Sub ProcBtnUp()
        Dim dsUpScreen As DataSet
        Dim strLink As String
        Dim strMnuTempPath As String
        Dim strMnuType As String
        Dim strMenuLink As String
        Dim strHdnVal As String
        Try
            dsUpScreen = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day. The
            ' menu and screen ids, user and job role follow as separate arguments.
            dsUpScreen = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsUpScreen.Tables.Count > 0 Then
                Dim dtrow As DataRow
                ' Only the first row of the first table is read.
                dtrow = dsUpScreen.Tables(0).Rows(0)
                ' HdnPageQryStrVal is saved here and restored at the end. In between it is
                ' overwritten with the target menu's values, so FnRetPageHdnVal can read them by
                ' part number while the link is built.
                strHdnVal = Me.HdnPageQryStrVal.Value
                ' The four fields are joined with "|" in the same order that parts 1 to 4 are read
                ' below: MId, ScrId, MenuPath, AccessRights. For example, M2, S5, A>B and RW give
                ' "M2|S5|A>B|RW".
                Me.HdnPageQryStrVal.Value = FnChkDBNull(dtrow("MId"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("ScrId"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("MenuPath"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("AccessRights"), "String").Trim
                strMenuLink = FnChkDBNull(dtrow("link"), "String").Trim
                strMnuType = FnChkDBNull(dtrow("MnuType"), "String").Trim
                ' Type "M" uses the stored link as it is. Any other type gets the query string.
                ' With link "p.aspx" and the example above, the result is
                ' "p.aspx?ACR=RW&MID=M2&SCR=S5&MPT=" followed by the URL-encoded "A>B".
                If strMnuType = "M" Then
                    strLink = strMenuLink
                Else
                    strLink = strMenuLink + "?ACR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3))
                End If
                ' Restoring the saved value keeps the page's own ids for the rest of the request.
                Me.HdnPageQryStrVal.Value = strHdnVal
                dtrow = Nothing
                ' strLink sits inside a single-quoted script literal, so it must not contain a
                ' single quote.
                strMnuTempPath = "<SCRIPT language='javascript'>FnLinkUp('" + strLink + "')</SCRIPT>"
                Me.RegisterStartupScript("UpMenu", strMnuTempPath)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works the same way as ProcBtnUp, but uses the top menu entry from FnGetTopMenuDetl. The
    ''' script is registered under "CloseMenu", so both scripts can be emitted in one request.
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTopScreen As DataSet
        Dim strLink As String
        Dim strMnuTempPath As String
        Dim strMnuType As String
        Dim strHdnVal As String
        Dim strMenuLink As String
        Try
            dsTopScreen = New DataSet
            dsTopScreen = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTopScreen.Tables.Count > 0 Then
                Dim dtrow As DataRow
                dtrow = dsTopScreen.Tables(0).Rows(0)
                strHdnVal = Me.HdnPageQryStrVal.Value
                Me.HdnPageQryStrVal.Value = FnChkDBNull(dtrow("MId"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("ScrId"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("MenuPath"), "String").Trim + "|"
                Me.HdnPageQryStrVal.Value += FnChkDBNull(dtrow("AccessRights"), "String").Trim
                strMenuLink = FnChkDBNull(dtrow("link"), "String").Trim
                strMnuType = FnChkDBNull(dtrow("MnuType"), "String").Trim
                If strMnuType = "M" Then
                    strLink = strMenuLink
                Else
                    strLink = strMenuLink + "?ACR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3))
                End If
                Me.HdnPageQryStrVal.Value = strHdnVal
                dtrow = Nothing
                strMnuTempPath = "<SCRIPT language='javascript'>FnLinkUp('" + strLink + "')</SCRIPT>"
                Me.RegisterStartupScript("CloseMenu", strMnuTempPath)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores ColnEntVar in Session under the screen id plus "EntColl", replacing any earlier
    ''' entry. ProcMainPgOpenAction calls this before redirecting, so the opened page can read the
    ''' collection by the same key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim strSrcID As String
        Try
            strSrcID = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strSrcID + "EntColl") Is Nothing Then
                Me.Session.Add(strSrcID + "EntColl", ColnEntVar)
            Else
                Session(strSrcID + "EntColl") = ColnEntVar
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Restores ColnEntVar for this screen. When nothing is stored, it rebuilds the defaults with
    ''' procInitEntVar, so ColnEntVar is always assigned afterwards.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim strSrcID As String
        Try
            strSrcID = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Not Session(strSrcID + "EntColl") Is Nothing Then
                ColnEntVar = Session(strSrcID + "EntColl")
            Else
                procInitEntVar()
            End If
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stores dsFlds in Session under the screen id plus "Dsflds", the same screen-scoped scheme as
    ''' the entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strSrcID As String
        Try
            strSrcID = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Session(strSrcID + "Dsflds") Is Nothing Then
                Me.Session.Add(strSrcID + "Dsflds", dsFlds)
            Else
                Session(strSrcID + "Dsflds") = dsFlds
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
        Dim strSrcID As String
        Try
            strSrcID = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            If Not Session(strSrcID + "Dsflds") Is Nothing Then
                dsFlds = Session(strSrcID + "Dsflds")
            End If
        Catch
            Throw
        End Try
    End Sub

    Private Sub ProcRefreshSessions()
        Try
            ' The browser language takes precedence over the branch default language. strlang is
            ' the language that ProcAsgnValToCaptn passes to FNReadResource.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The status panel shows the server's current date, while tdBusDt shows the session's
            ' business date. The two can differ.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills the page header from parts 1 to 3 of HdnPageQryStrVal and from session values. The
    ''' user panel reads as the user id followed by the job role in brackets.
    ''' </summary>
    Private Sub ProcAsgnEntValues()
        Try
            Me.HdnMenuID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 1)
            Me.HdnScreenID.Value = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(Me.HdnPageQryStrVal.Value, 3)
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Saves through FnSaveValues. Any result other than "-1" shows the message for the current
    ''' action. On "-1", it reloads from the dataset, prefixes the toolbar string, and sets both
    ''' clear flags True, so the next ProcClearAction wipes key and non-key fields. It then shows
    ''' the success message with code "F".
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    ' HdnErrMsgTxt is set to "-1" before FnShowMsgPage is called with True.
                    ' Approval, reject, confirm, execute and delete follow the same order.
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("F", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads history through FnGetHistoryValues. On success both clear flags are False, so a later
    ''' Clear keeps the loaded fields. Focus goes to txtGetIt rather than a data field.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try

            Select Case FnGetHistoryValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, True)
                    FnEnableBtnCtls(True)
                    Me.SetFocus("txtGetIt")
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ProcEditAction, but the record comes from FnGetDraftValues. Key and non-key
    ''' fields are both kept on a later Clear.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Select Case FnGetDraftValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(True, True)
                    FnEnableBtnCtls(True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Loads an unauthorised record. On success key controls and sub-key controls are disabled, and
    ''' focus moves to txtGetIt.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Select Case FnGetUnauthorised()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = False
                    Me.ViewState("ClrNonKeyFlds") = False
                    FnShowNonKeyFlds(False, False)
                    FnEnableKeyCtls(False)
                    FnEnableSubKeyCtls(False)
                    FnEnableBtnCtls(True)
                    Me.SetFocus("txtGetIt")
            End Select
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same save and clear-flag sequence as ProcDraftAction, but reports success with code
    ''' "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("AP", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same sequence as ProcApprovalAction, with success code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("R", True)
            End Select
        Catch
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Uses the same sequence as ProcApprovalAction, with success code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Select Case FnSaveValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.ViewState("ClrKeyFlds") = True
                    Me.ViewState("ClrNonKeyFlds") = True
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("CN", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success this neither reloads from the dataset nor changes the toolbar string or clear
    ''' flags. It only sets HdnErrMsgTxt and shows code "E".
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Select Case FnExecuteValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("E", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' On success, reads the report URL from the first row of TBLCONTROLDEF in dsFlds, then opens
    ''' it through ProcGenerateRpt. That table must have at least one row.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Select Case FnPrintValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    Dim dsrow As DataRow
                    dsrow = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                    ProcGenerateRpt(dsrow("URL"))
                    dsrow = Nothing
                    ' Focus returns to the first data control, because the report opens in a
                    ' separate window.
                    FnFocusToFirstCtl()
            End Select
        Catch
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Reloads and updates the toolbar string like the save actions, but leaves both clear flags as
    ''' the previous action set them. It then shows code "D".
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Select Case FnDeleteValues()
                Case Is <> "-1"
                    FnShowMsgPage(ToolTxt.Value.Trim, False)
                Case Else
                    FnRetriveFromDs()
                    Me.HdnDynTlBrChange.Value = Me.ToolTxt.Value + "#" + Me.HdnDynTlBrChange.Value
                    Me.HdnErrMsgTxt.Value = "-1"
                    FnShowMsgPage("D", True)
            End Select
        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
