Option Strict Off
Option Explicit On

Imports TTSelector.TTSelector
Imports System.Data
Imports OM_SysAdmin.BOOMTransactions_OverrideDet
Imports TTDateWeb.CLSDateValidation

Namespace WELNONO
Partial Public Class UL_SAMSequenceCreator_View : Inherits System.Web.UI.Page

#Region " Procedures and Functions for Rad Controls"
    ''' <summary>
    ''' Builds the 24-slot array (indices 0 to 23) of entity variables; each slot is a Collection
    ''' holding a value under key "INNERTEXT" and the variable name under key "NAME", so readers can
    ''' look up either part by key instead of by position.
    ''' </summary>
    Private Sub procInitEntVar()
        Try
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
            ' Menu id, screen id (next slot) and access rights (slot 14) are read from positions
            ' 1, 2 and 4 of HdnPageQryStrVal rather than from Session, so that hidden field must
            ' already be filled before this runs.
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT")
            ColnEntVar(4).Add("evMnuId", "NAME")

            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT")
            ColnEntVar(5).Add("evScrId", "NAME")

            ColnEntVar(6) = New Collection
            ' The operation tag starts as the fixed letter "Z", while the status, task and
            ' modified-by slots start empty and are left for later steps to fill.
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
            ' The ASP.NET session id is stored under "evGenUniqueID", so every page opened within
            ' one browser session gets the same value here.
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
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "UP Menu"
    Private Sub ProcBtnUp()
        Dim dsUpMenuItems As DataSet
        Dim strLinkUp, strRt, strOpMnuLevel, strSrc, strHdnVal As String

        Try
            dsUpMenuItems = New DataSet
            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it changes on every call; menu id, user and job role select which "up" menu entry is
            ' returned.
            dsUpMenuItems = ObjOmMgr.FnGetUpMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            ' Nothing is registered when no table comes back; the code then reads only the first
            ' row of the first table.
            If dsUpMenuItems.Tables.Count > 0 Then
                Dim drMenuRow As DataRow
                drMenuRow = dsUpMenuItems.Tables(0).Rows(0)
                ' The page's own hidden value is saved here and put back after the link is built,
                ' because the next four lines overwrite it as MId|ScrId|MenuPath|AccessRights and
                ' later code (including the session storage keys) reads the screen id from it.
                strHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenuRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("AccessRights"), "String").Trim()
                strSrc = FnChkDBNull(drMenuRow("link"), "String").Trim()
                strOpMnuLevel = FnChkDBNull(drMenuRow("MnuType"), "String").Trim()
                ' Menu type "M" uses the link as it stands; any other type gets ACR, MID, SCR and
                ' MPT appended from positions 4, 1, 2 and 3 of the rebuilt value, with only the
                ' menu path URL-encoded because it may hold spaces or separators.
                If strOpMnuLevel = "M" Then
                    strLinkUp = strSrc
                Else
                    strLinkUp = strSrc + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = strHdnVal
                drMenuRow = Nothing
                ' The browser is sent to the link through the client-side FnLinkUp function,
                ' registered under key "UpMenu" so it is added at most once per response.
                strRt = "<SCRIPT language='javascript'>FnLinkUp('" + strLinkUp + "')</SCRIPT>"
                RegisterStartupScript("UpMenu", strRt)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Close Menu"
    ''' <summary>
    ''' Works the same way as ProcBtnUp, except that it asks FnGetTopMenuDetl for the menu entry and
    ''' registers the script under key "CloseMenu".
    ''' </summary>
    Private Sub ProcBtnClose()
        Dim dsTopMenuItems As DataSet
        Dim strLinkUp, strRt, strOpMnuLevel, strSrc, strHdnVal As String

        Try
            dsTopMenuItems = New DataSet
            dsTopMenuItems = ObjOmMgr.FnGetTopMenuDetl(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString, FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))
            If dsTopMenuItems.Tables.Count > 0 Then
                Dim drMenuRow As DataRow
                drMenuRow = dsTopMenuItems.Tables(0).Rows(0)
                ' As in ProcBtnUp, the original hidden value is saved and restored so the rebuilt
                ' MId|ScrId|MenuPath|AccessRights string is used only for building the link.
                strHdnVal = HdnPageQryStrVal.Value
                HdnPageQryStrVal.Value = FnChkDBNull(drMenuRow("MId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("ScrId"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("MenuPath"), "String").Trim() + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(drMenuRow("AccessRights"), "String").Trim()
                strSrc = FnChkDBNull(drMenuRow("link"), "String").Trim()
                strOpMnuLevel = FnChkDBNull(drMenuRow("MnuType"), "String").Trim()
                If strOpMnuLevel = "M" Then
                    strLinkUp = strSrc
                Else
                    strLinkUp = strSrc + "?ACR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) + "&MID=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) + "&SCR=" + FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + "&MPT=" + System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = strHdnVal
                drMenuRow = Nothing
                strRt = "<SCRIPT language='javascript'>FnLinkUp('" + strLinkUp + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", strRt)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Procedures and Functions to Toolbar"
#Region "Procedure to Retun values to that of stored in Session(EntColl) to ColnEntvar "
    ''' <summary>
    ''' Saves ColnEntVar in Session under the screen id plus "EntColl", so each screen keeps its own
    ''' entry; GetEntColFrmStorage reads it back on a later request.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Dim strGUID As String
        Try
            strGUID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            ' Both branches put the same array under the same key; the first call creates the
            ' entry and later calls replace it.
            If Session(strGUID + "EntColl") Is Nothing Then
                Session.Add(strGUID + "EntColl", ColnEntVar)
            Else
                Session(strGUID + "EntColl") = ColnEntVar
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Procedure to assign values to the collection from  storage "
    ''' <summary>
    ''' Restores ColnEntVar from the per-screen Session entry; when no entry exists yet, it rebuilds
    ''' the defaults with procInitEntVar instead of leaving the array empty.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Dim strGUID As String
        Try
            strGUID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strGUID + "EntColl") Is Nothing Then
                ' The stored object is cast back to Collection(), which is the type
                ' AsgnEntColintoStorage puts in; anything else under this key would make the cast
                ' throw.
                ColnEntVar = CType(Session(strGUID + "EntColl"), Collection())
            Else
                procInitEntVar()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Procedure to Retun values to that of stored in Session(DsFld) to dsFlds "
    ''' <summary>
    ''' Stores dsFlds under the screen id plus "Dsflds", using the same per-screen keying as the
    ''' entity collection.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Dim strGUID As String
        Try
            strGUID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Session(strGUID + "Dsflds") Is Nothing Then
                Session.Add(strGUID + "Dsflds", dsFlds)
            Else
                Session(strGUID + "Dsflds") = dsFlds
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Procedure to assign values to the dsflds  from  storage "
    ''' <summary>
    ''' Restores dsFlds from Session; unlike GetEntColFrmStorage, it has no fallback, so when
    ''' nothing is stored dsFlds keeps whatever value it already had.
    ''' </summary>
    Private Sub GetDsfldsFrmSession()
        Dim strGUID As String
        Try
            strGUID = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            If Not Session(strGUID + "Dsflds") Is Nothing Then
                dsFlds = CType(Session(strGUID + "Dsflds"), DataSet)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region "Procedure to Refresh All Sessions -This shall be done on click of Refresh Record "
    Private Sub ProcRefreshSessions()

        Try
            ' Picks the user's browser language when Session has one and falls back to the branch
            ' default language otherwise.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If
            tdBusDt.InnerText = Session("evBusnsDt")
            ' The status bar shows today's server date, while the cell above shows the business
            ' date from Session; the two can differ.
            sbDatePnl.InnerText = Now.Date
            FnRecModifyStatus(False)
            ' The screen type comes from the SCRTYP query string value on every refresh, not from
            ' the hidden field.
            StrScrType = Request.QueryString("SCRTYP")
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region 'complete

#Region "Procedure to Assign Values "
    Private Sub ProcAsgnEntValues()

        Try
            ' Copies menu id, screen id and menu path (positions 1, 2 and 3 of HdnPageQryStrVal)
            ' into their own hidden fields and header cell.
            HdnMenuID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 1)
            HdnScreenID.Value = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)
            tdMenuPath.InnerText = FnRetPageHdnVal(HdnPageQryStrVal.Value, 3)
            ' String concatenation with & turns a missing Session value into an empty string, so a
            ' missing branch name gives text like "BankName-".
            tdBankName.InnerText = Session("evBnkName") & "-" & Session("evBrName")
            LBLCmpName.Text = Session("evCmpName")
            tdPrdDesc.InnerText = Session("evPrdDesc")
            sbUsrPnl.InnerText = Session("evUsrId") & "[" & Session("evJobRole") & "]"
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Draft "
    ''' <summary>
    ''' Draft, Approval, Reject and Confirm all save through FnSaveValues and differ only in the
    ''' message code passed on success ("F", "AP", "R", "CN").
    ''' </summary>
    Private Sub ProcDraftAction()
        Dim strSaveStatus As Object
        Try
            strSaveStatus = FnSaveValues()
            ' With Option Strict Off the Object result is compared to "-1" at run time; "-1" means
            ' success here, and any other value makes the page show a message using the trimmed
            ' ToolTxt text.
            If strSaveStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                ' The current toolbar action is put at the front of a "#"-separated history: with
                ' ToolTxt "F" and an existing value "AP", the field becomes "F#AP".
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' Both clear flags are set so key and non-key fields are cleared after a
                ' successful save, and HdnErrMsgTxt "-1" marks the result as a success.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("F", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For GetHistory "
    ''' <summary>
    ''' Loads history records through FnGetHistoryValues; on "-1" it reloads the fields, keeps both
    ''' key and non-key values, shows non-key fields with arguments (False, True), enables buttons
    ''' and puts focus on txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Dim strGetStatus As Object
        Try
            strGetStatus = FnGetHistoryValues()
            If strGetStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ' The clear flags are False here, unlike the save actions, so the values just
                ' loaded stay on screen.
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For GetDraft "
    ''' <summary>
    ''' Same pattern as ProcGetHistoryAction but through FnGetDraftValues, calls FnShowNonKeyFlds
    ''' with (True, True), and does not move the focus.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Dim strGetStatus As Object
        Try
            strGetStatus = FnGetDraftValues()
            If strGetStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For GetUnauthorised "
    ''' <summary>
    ''' Loads unauthorised records; on success it also disables key and sub-key controls while
    ''' enabling the buttons, so the loaded keys stay fixed while the record is worked on.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Dim strGetStatus As Object
        Try
            strGetStatus = FnGetUnauthorised()
            If strGetStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
                Exit Sub
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False
                FnShowNonKeyFlds(False, False)
                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)
                FnEnableBtnCtls(True)
                SetFocus("txtGetIt")
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Approval "
    Private Sub ProcApprovalAction()
        Dim strSaveStatus As Object
        Try
            ' Approval saves through the same FnSaveValues as Draft; the message code "AP" sent
            ' below is what sets its outcome apart.
            strSaveStatus = FnSaveValues()
            If strSaveStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("AP", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Reject "
    Private Sub ProcRejectAction()
        Dim strSaveStatus As Object
        Try
            ' Reject follows the same save-then-clear sequence and reports success with code "R".
            strSaveStatus = FnSaveValues()
            If strSaveStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("R", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Confirm "
    Private Sub ProcConfirmAction()
        Dim strSaveStatus As Object
        Try
            ' Confirm follows the same sequence and reports success with code "CN".
            strSaveStatus = FnSaveValues()
            If strSaveStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("CN", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Execute "

    ''' <summary>
    ''' Execute runs FnExecuteValues and, on "-1", only marks success and shows code "E"; it neither
    ''' reloads fields, nor changes the toolbar history, nor sets the clear flags.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Dim strSaveStatus As Object
        Try
            strSaveStatus = FnExecuteValues()
            If strSaveStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("E", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Print "
    Private Sub ProcPrintAction()
        Dim drPrint As DataRow
        Dim strPrintStatus As Object
        Try
            strPrintStatus = FnPrintValues()
            If strPrintStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                ' On success the report URL is read from the first row of the TBLCONTROLDEF table
                ' in dsFlds, so dsFlds must already hold that table with at least one row.
                drPrint = dsFlds.Tables("TBLCONTROLDEF").Rows(0)
                ProcGenerateRpt(drPrint("URL"))
                drPrint = Nothing
                ' After the report is generated, focus goes back to the first control instead of
                ' showing a message page.
                FnFocusToFirstCtl()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#Region " Procedure For Delete "
    ''' <summary>
    ''' Delete reloads fields and records the toolbar action like the save actions, but sets no
    ''' ViewState clear flags, so field clearing is left to whatever those flags already hold.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Dim strDeleteStatus As Object
        Try
            strDeleteStatus = FnDeleteValues()
            If strDeleteStatus <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim(), False)
            Else
                FnRetriveFromDs()
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value
                HdnErrMsgTxt.Value = "-1"
                FnShowMsgPage("D", True)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region 'complete

#End Region 'complete

End Class
End Namespace
