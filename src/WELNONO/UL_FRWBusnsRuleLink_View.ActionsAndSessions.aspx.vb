Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports TTDataAccess
Imports DAL_SysAdmin

Imports System.Data.SqlClient
Imports System.Data
Imports TTDateWeb

Imports TTSelector
Imports TTtext


Namespace WELNONO
Partial Public Class UL_FRWBusnsRuleLink_View
    Inherits System.Web.UI.Page

    Private Sub procInitEntVar()
        Try
            '1
            ReDim ColnEntVar(23)
            ColnEntVar(0) = New Collection
            ColnEntVar(0).Add(Session("evUsrId"), "INNERTEXT", , )
            ColnEntVar(0).Add("evUsrId", "NAME", , )

            '2
            ColnEntVar(1) = New Collection
            ColnEntVar(1).Add(Session("evJobRole"), "INNERTEXT", , )
            ColnEntVar(1).Add("evJobRole", "NAME", , )

            '3
            ColnEntVar(2) = New Collection
            ColnEntVar(2).Add(Session("evLogDt"), "INNERTEXT", , )
            ColnEntVar(2).Add("evLogDt", "NAME", , )

            '4
            ColnEntVar(3) = New Collection
            ColnEntVar(3).Add(Session("evLogTime"), "INNERTEXT", , )
            ColnEntVar(3).Add("evLogTime", "NAME", , )

            '5
            ColnEntVar(4) = New Collection
            ColnEntVar(4).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), "INNERTEXT", , )
            ColnEntVar(4).Add("evMnuId", "NAME", , )

            '6
            ColnEntVar(5) = New Collection
            ColnEntVar(5).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2), "INNERTEXT", , )
            ColnEntVar(5).Add("evScrId", "NAME", , )

            '7
            ColnEntVar(6) = New Collection
            ColnEntVar(6).Add("Z", "INNERTEXT", , )
            ColnEntVar(6).Add("evOprtnTag", "NAME", , )

            '8
            ColnEntVar(7) = New Collection
            ColnEntVar(7).Add("", "INNERTEXT", , )
            ColnEntVar(7).Add("evRecStatus", "NAME", , )

            '9
            ColnEntVar(8) = New Collection
            ColnEntVar(8).Add("", "INNERTEXT", , )
            ColnEntVar(8).Add("evTaskName", "NAME", , )

            '10
            ColnEntVar(9) = New Collection
            ColnEntVar(9).Add(Session("evBrId"), "INNERTEXT", , )
            ColnEntVar(9).Add("evBrId", "NAME", , )

            '11
            ColnEntVar(10) = New Collection
            ColnEntVar(10).Add(Session("evBrName"), "INNERTEXT", , )
            ColnEntVar(10).Add("evBrName", "NAME", , )

            '12
            ColnEntVar(11) = New Collection
            ColnEntVar(11).Add(Session("evBusnsDt"), "INNERTEXT", , )
            ColnEntVar(11).Add("evBusnsDt", "NAME", , )

            '13
            ColnEntVar(12) = New Collection
            ColnEntVar(12).Add(Session("evBrCyId"), "INNERTEXT", , )
            ColnEntVar(12).Add("evBrCyId", "NAME", , )

            '14
            ColnEntVar(13) = New Collection
            ColnEntVar(13).Add(Session("evBrDefLangId"), "INNERTEXT", , )
            ColnEntVar(13).Add("evBrDefLangId", "NAME", , )

            '15
            ColnEntVar(14) = New Collection
            ColnEntVar(14).Add(FnRetPageHdnVal(HdnPageQryStrVal.Value, 4), "INNERTEXT", , )
            ColnEntVar(14).Add("evAccessRights", "NAME", , )

            '16
            ColnEntVar(15) = New Collection
            ColnEntVar(15).Add(Session("evDateTime"), "INNERTEXT", , )
            ColnEntVar(15).Add("evDateTime", "NAME", , )

            '17
            ColnEntVar(16) = New Collection
            ColnEntVar(16).Add(Session("evUsrBrwLang"), "INNERTEXT", , )
            ColnEntVar(16).Add("evUsrBrwLang", "NAME", , )

            '18
            ColnEntVar(17) = New Collection
            ColnEntVar(17).Add(Session.SessionID, "INNERTEXT", , )
            ColnEntVar(17).Add("evGenUniqueID", "NAME", , )

            '19
            ColnEntVar(18) = New Collection
            ColnEntVar(18).Add("", "INNERTEXT", , )
            ColnEntVar(18).Add("evOMSplValue", "NAME", , )

            '20
            ColnEntVar(19) = New Collection
            ColnEntVar(19).Add("", "INNERTEXT", , )
            ColnEntVar(19).Add("evOMSessionValue", "NAME", , )

            '21
            ColnEntVar(20) = New Collection
            ColnEntVar(20).Add(Session("evCmpName"), "INNERTEXT", , )
            ColnEntVar(20).Add("evCmpName", "NAME", , )

            '22
            ColnEntVar(21) = New Collection
            ColnEntVar(21).Add("", "INNERTEXT", , )
            ColnEntVar(21).Add("evRecModifiedStatus", "NAME", , )

            '23
            ColnEntVar(22) = New Collection
            ColnEntVar(22).Add("", "INNERTEXT", , )
            ColnEntVar(22).Add("evModifiedBy", "NAME", , )

            '24
            ColnEntVar(23) = New Collection
            ColnEntVar(23).Add("", "INNERTEXT", , )
            ColnEntVar(23).Add("evModifiedDate", "NAME", , )


        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Asks the object manager for the menu entry above the current one and turns it into a target
    ''' URL. It then registers a startup script that passes that URL to the client function
    ''' FnLinkUp. HdnPageQryStrVal is borrowed while the URL is built and is put back before the
    ''' method ends.
    ''' </summary>
    Private Sub ProcBtnUp()
        Try
            Dim objDS As New DataSet
            Dim objDR As DataRow
            Dim StrLink As String
            Dim StrUpLink As String
            Dim StrMenuType As String
            Dim StrClientScript As String
            Dim TempHdnVal As String

            ' The first argument joins the screen id, the user id and the current time of day, so
            ' it differs from call to call. The other arguments are the menu id, the user id and
            ' the job role.
            objDS = ObjOmMgr.FnGetUpMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If objDS.Tables.Count > 0 Then
                ' Row 0 of the first returned table holds the target menu entry.
                objDR = objDS.Tables(0).Rows(0)

                ' The page's own menu and screen context is saved here so that FnRetPageHdnVal can
                ' read the target's fields from the same hidden field.
                TempHdnVal = HdnPageQryStrVal.Value

                ' Rebuilds the hidden value in the four-field layout
                ' "MId|ScrId|MenuPath|AccessRights", so positions 1 to 4 of FnRetPageHdnVal give
                ' menu id, screen id, menu path and access rights. The same positions are read for
                ' evMnuId, evScrId and evAccessRights in procInitEntVar.
                HdnPageQryStrVal.Value = FnChkDBNull(objDR.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("AccessRights"), "String").Trim

                StrLink = FnChkDBNull(objDR.Item("link"), "String").Trim
                StrMenuType = FnChkDBNull(objDR.Item("MnuType"), "String").Trim

                ' For menu type "M" the stored link is used as it is. Any other type gets ACR,
                ' MID, SCR and MPT parameters. Example: link "a.aspx", MId "10", ScrId "S1", path
                ' "X > Y" and rights "RW" give "a.aspx?ACR=RW&MID=10&SCR=S1&MPT=X+%3e+Y". Only the
                ' path is URL-encoded.
                If StrMenuType = "M" Then
                    StrUpLink = StrLink
                Else
                    StrUpLink = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & _
                                      "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & _
                                      "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & _
                                      "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                ' Restores the page's own context. Session keys and entity values later read the
                ' screen and menu id from this field, so leaving the target's values here would
                ' point them at another screen.
                HdnPageQryStrVal.Value = TempHdnVal

                objDR = Nothing

                StrClientScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrUpLink + "')</SCRIPT>"
                ' Startup scripts are kept apart by key, so "UpMenu" here and "CloseMenu" in
                ' ProcBtnClose can both be registered on the same page without replacing each
                ' other.
                RegisterStartupScript("UpMenu", StrClientScript)
            End If

        Catch objException As Exception
            ' A bare Throw rethrows with the original stack trace. The Try blocks in both files
            ' add no handling of their own.
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcBtnUp, but fetches the entry with FnGetTopMenuDetl and
    ''' registers under "CloseMenu". Both methods end in the client call FnLinkUp.
    ''' </summary>
    Private Sub ProcBtnClose()
        Try
            Dim objDS As New DataSet
            Dim objDR As DataRow
            Dim StrLink As String
            Dim StrUpLink As String
            Dim StrMenuType As String
            Dim StrClientScript As String
            Dim TempHdnVal As String

            objDS = ObjOmMgr.FnGetTopMenuDetl(CStr(FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) + Session("evUsrId") + Now.TimeOfDay.ToString), FnRetPageHdnVal(HdnPageQryStrVal.Value, 1), Session("evUsrId"), Session("evJobRole"))

            If objDS.Tables.Count > 0 Then
                objDR = objDS.Tables(0).Rows(0)

                TempHdnVal = HdnPageQryStrVal.Value

                HdnPageQryStrVal.Value = FnChkDBNull(objDR.Item("MId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("ScrId"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("MenuPath"), "String").Trim + "|"
                HdnPageQryStrVal.Value += FnChkDBNull(objDR.Item("AccessRights"), "String").Trim

                StrLink = FnChkDBNull(objDR.Item("link"), "String").Trim
                StrMenuType = FnChkDBNull(objDR.Item("MnuType"), "String").Trim

                If StrMenuType = "M" Then
                    StrUpLink = StrLink
                Else
                    StrUpLink = StrLink & "?ACR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 4) & _
                                      "&MID=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 1) & _
                                      "&SCR=" & FnRetPageHdnVal(HdnPageQryStrVal.Value, 2) & _
                                      "&MPT=" & System.Web.HttpUtility.UrlEncode(FnRetPageHdnVal(HdnPageQryStrVal.Value, 3))
                End If

                HdnPageQryStrVal.Value = TempHdnVal

                objDR = Nothing

                StrClientScript = "<SCRIPT language='javascript'>FnLinkUp('" + StrUpLink + "')</SCRIPT>"
                RegisterStartupScript("CloseMenu", StrClientScript)
            End If

        Catch objException As Exception
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Stores ColnEntVar in session under the screen id followed by "EntColl", so each screen keeps
    ''' its own entity values across requests. GetEntColFrmStorage reads the same key.
    ''' </summary>
    Private Sub AsgnEntColintoStorage()
        Try
            Dim strScrId As String

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strScrId + "EntColl") Is Nothing Then
                ' Either branch leaves the key holding the current ColnEntVar array.
                Session.Add(strScrId + "EntColl", ColnEntVar)
            Else
                Session(strScrId + "EntColl") = ColnEntVar
            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Loads ColnEntVar from the screen's session key. When nothing has been stored there yet, it
    ''' builds a fresh array with procInitEntVar.
    ''' </summary>
    Private Sub GetEntColFrmStorage()
        Try
            Dim strScrId As String

            ' The key depends on field 2 of HdnPageQryStrVal, so that hidden field must already
            ' hold the screen id. Otherwise the wrong key, or a shared one, is used.
            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Not Session(strScrId + "EntColl") Is Nothing Then
                ColnEntVar = Session(strScrId + "EntColl")
            Else
                procInitEntVar()
            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Keeps dsFlds in session under the screen id followed by "Dsflds". GetDsfldsFrmSession reads
    ''' the same key.
    ''' </summary>
    Private Sub AsgnDsfldsintoSession()
        Try
            Dim strScrId As String

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            If Session(strScrId + "Dsflds") Is Nothing Then
                Session.Add(strScrId + "Dsflds", dsFlds)
            Else
                Session(strScrId + "Dsflds") = dsFlds
            End If

        Catch

            Throw

        End Try
    End Sub
    Private Sub GetDsfldsFrmSession()
        Try
            Dim strScrId As String

            strScrId = FnRetPageHdnVal(HdnPageQryStrVal.Value, 2)

            ' Unlike GetEntColFrmStorage there is no fallback here. If nothing is stored, dsFlds
            ' keeps whatever it already held, so FnInitDataset must have built it for the dataset
            ' code to find its tables.
            If Not Session(strScrId + "Dsflds") Is Nothing Then
                dsFlds = Session(strScrId + "Dsflds")
            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Sets the page language, fills the business-date and today's-date panels, resets the modified
    ''' state with FnRecModifyStatus(False) and reads the screen type from the SCRTYP query
    ''' parameter.
    ''' </summary>
    Private Sub ProcRefreshSessions()
        Try
            ' The user's browser language wins. The branch default language is used only when that
            ' session entry is Nothing.
            If Not IsNothing(Session("evUsrBrwLang")) Then
                strlang = Session("evUsrBrwLang")
            Else
                strlang = Session("evBrDefLangId")
            End If

            tdBusDt.InnerText = Session("evBusnsDt")
            ' Now.Date() is the server's date with the time set to midnight, turned into text by
            ' the default conversion.
            sbDatePnl.InnerText = Now.Date()

            FnRecModifyStatus(False)

            StrScrType = Request.QueryString.Item("SCRTYP")

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Copies the menu id and screen id into their own hidden fields and fills the header panels.
    ''' The user panel shows the user id followed by the job role in brackets, for example
    ''' "U1[ADMIN]".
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
    ''' Success is a result equal to "-1". Any other result shows the message page with ToolTxt's
    ''' trimmed text and False. On success the reply in dsFlds is shown in the controls, ToolTxt is
    ''' added to the front of HdnDynTlBrChange, both clear flags are set, HdnErrMsgTxt becomes "-1"
    ''' and the message page is called with "F" and True.
    ''' </summary>
    Private Sub ProcDraftAction()
        Try
            Dim objRes As Object

            objRes = FnSaveValues()

            If objRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                ' Prepends the new toolbar entry with "#". Example: ToolTxt "T2" and
                ' HdnDynTlBrChange "T1" give "T2#T1", so the newest entry comes first.
                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ' These flags live in ViewState and so reach the next postback. The save-type
                ' actions set both to True, while the three fetch actions set both to False.
                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("F", True)
            End If

        Catch
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Fetches history values and, on success, shows them with the non-key fields disabled and the
    ''' key fields enabled. FnShowNonKeyFlds focuses the first key control, and the later SetFocus
    ''' call then replaces that focus target with txtGetIt.
    ''' </summary>
    Private Sub ProcGetHistoryAction()
        Try
            Dim objRes As Object

            objRes = FnGetHistoryValues()

            If objRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(False, True)
                FnEnableBtnCtls(True)

                SetFocus("txtGetIt")

            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Fetches draft values and, on success, enables the non-key fields and disables the key
    ''' fields. FnShowNonKeyFlds then focuses TXTBruleId if that box is enabled.
    ''' </summary>
    Private Sub ProcGetDraftAction()
        Try
            Dim objRes As Object

            objRes = FnGetDraftValues()

            If (objRes <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                FnShowNonKeyFlds(True, True)
                FnEnableBtnCtls(True)
            End If

        Catch

            Throw

        End Try
    End Sub


    ''' <summary>
    ''' Loads an unauthorised record for viewing. It ends with the non-key fields, the key fields
    ''' and the key finder all disabled, and focus moved to txtGetIt.
    ''' </summary>
    Private Sub ProcGetUnauthorised()
        Try
            Dim objRes As Object

            objRes = FnGetUnauthorised()

            If (objRes <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = False
                ViewState("ClrNonKeyFlds") = False

                ' FnShowNonKeyFlds(False, False) turns the key controls on without moving focus.
                ' The two calls after it turn them off again, so they must stay after this line.
                FnShowNonKeyFlds(False, False)

                FnEnableKeyCtls(False)
                FnEnableSubKeyCtls(False)

                FnEnableBtnCtls(True)

                SetFocus("txtGetIt")

            End If

        Catch

            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as ProcDraftAction, saving through FnSaveValues. The only difference
    ''' is the success code "AP".
    ''' </summary>
    Private Sub ProcApprovalAction()
        Try
            Dim objRes As Object

            objRes = FnSaveValues()

            If objRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("AP", True)
            End If

        Catch

            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Saves through FnSaveValues like the draft and approval actions, with the success code "R".
    ''' </summary>
    Private Sub ProcRejectAction()
        Try
            Dim objRes As Object

            objRes = FnSaveValues()

            If objRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("R", True)
            End If

        Catch

            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Saves through FnSaveValues like the other save-type actions, with the success code "CN".
    ''' </summary>
    Private Sub ProcConfirmAction()
        Try
            Dim objRes As Object

            objRes = FnSaveValues()

            If objRes <> "-1" Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                ViewState("ClrKeyFlds") = True
                ViewState("ClrNonKeyFlds") = True

                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("CN", True)
            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' After FnExecuteValues this method neither calls FnRetriveFromDs nor touches the clear flags.
    ''' The reply is merged into dsFlds, but the controls are not refreshed from it here.
    ''' </summary>
    Private Sub ProcExecuteAction()
        Try
            Dim objRes As Object

            objRes = FnExecuteValues()

            If (objRes <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("E", True)
            End If

        Catch

            Throw

        End Try
    End Sub
    ''' <summary>
    ''' On success, the report address in TBLCONTROLDEF row 0 is handed to ProcGenerateRpt, and
    ''' focus then goes to the first non-key control if it is enabled.
    ''' </summary>
    Private Sub ProcPrintAction()
        Try
            Dim objRes As Object
            objRes = FnPrintValues()

            If (objRes <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                Dim objDr As DataRow

                objDr = dsFlds.Tables("TBLCONTROLDEF").Rows(0)

                ProcGenerateRpt(objDr("URL"))

                objDr = Nothing

                FnFocusToFirstCtl()

            End If

        Catch

            Throw

        End Try
    End Sub

    ''' <summary>
    ''' On success this shows the reply, prepends the toolbar entry and calls the message page with
    ''' "D". Unlike the save-type actions it leaves ClrKeyFlds and ClrNonKeyFlds as they were.
    ''' </summary>
    Private Sub ProcDeleteAction()
        Try
            Dim objRes As Object

            objRes = FnDeleteValues()

            If (objRes <> "-1") Then
                FnShowMsgPage(ToolTxt.Value.Trim, False)
            Else
                FnRetriveFromDs()

                HdnDynTlBrChange.Value = ToolTxt.Value + "#" + HdnDynTlBrChange.Value

                HdnErrMsgTxt.Value = "-1"

                FnShowMsgPage("D", True)
            End If

        Catch
            Throw
        End Try
    End Sub

End Class
End Namespace
